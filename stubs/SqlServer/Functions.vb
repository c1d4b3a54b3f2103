' Part of the SQL Server stand-in: T-SQL functions and operators that SQLite lacks, registered on
' every connection under the tsql_ names the translation writes.
Imports System.Globalization
Imports Microsoft.Data.Sqlite

Public Module Functions
    Private Function IsNull(ByVal v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Public Sub Register(ByVal c As SqliteConnection)
        c.CreateFunction(Of Object, Object, Object)("tsql_add", AddressOf Add, True)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_convert", AddressOf ConvertTo, True)
        c.CreateFunction(Of Object, Object)("tsql_len", Function(v) If(IsNull(v), Nothing, CObj(CLng(Engine.ToText(v).TrimEnd(" "c).Length))), True)
        c.CreateFunction(Of Object)("tsql_getdate", Function() Engine.DateText(Now), False)
        c.CreateFunction(Of Object, Object, Object)("tsql_right", Function(v, n) If(IsNull(v) OrElse IsNull(n), Nothing, CObj(Right(Engine.ToText(v), CInt(Engine.ToNumber(n))))), True)
        c.CreateFunction(Of Object, Object)("tsql_space", Function(n) If(IsNull(n), Nothing, CObj(Space(CInt(Engine.ToNumber(n))))), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_replicate", Function(v, n) If(IsNull(v) OrElse IsNull(n), Nothing, CObj(String.Concat(Enumerable.Repeat(Engine.ToText(v), CInt(Engine.ToNumber(n)))))), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_charindex", Function(f, v) If(IsNull(f) OrElse IsNull(v), Nothing, CObj(CLng(Engine.ToText(v).IndexOf(Engine.ToText(f), StringComparison.OrdinalIgnoreCase) + 1))), True)
        c.CreateFunction(Of Object, Object)("tsql_year", Function(v) DatePart("year", v), True)
        c.CreateFunction(Of Object, Object)("tsql_month", Function(v) DatePart("month", v), True)
        c.CreateFunction(Of Object, Object)("tsql_day", Function(v) DatePart("day", v), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_datepart", Function(p, v) DatePart(CStr(p), v), True)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_dateadd", AddressOf DateAdd_, True)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_datediff", AddressOf DateDiff_, True)
        c.CreateFunction(Of Object, Object)("tsql_floor", Function(v) If(IsNull(v), Nothing, CObj(Math.Floor(CDbl(Engine.ToNumber(v))))), True)
        c.CreateFunction(Of Object, Object)("tsql_ceiling", Function(v) If(IsNull(v), Nothing, CObj(Math.Ceiling(CDbl(Engine.ToNumber(v))))), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_scale", Function(v, n) If(TypeOf v Is Double, CObj(CDbl(Math.Round(CDec(v), CInt(n), MidpointRounding.AwayFromZero))), v), True)
    End Sub

    ''' <summary>"+": text joins text, otherwise numbers add; NULL gives NULL.</summary>
    Private Function Add(ByVal a As Object, ByVal b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        If TypeOf a Is String AndAlso TypeOf b Is String Then Return CStr(a) & CStr(b)
        Dim x As Object = Engine.ToNumber(a), y As Object = Engine.ToNumber(b)
        If TypeOf x Is Long AndAlso TypeOf y Is Long Then Return CLng(x) + CLng(y)
        Return Convert.ToDouble(x) + Convert.ToDouble(y)
    End Function

    Private Function ConvertTo(ByVal type As Object, ByVal v As Object, ByVal style As Object) As Object
        If IsNull(v) Then Return Nothing
        Dim t As String = CStr(type)
        If t.Contains("char") OrElse t.Contains("text") Then
            If TypeOf v Is String AndAlso Not IsNull(style) Then
                Dim d As Object = Engine.ToDate(v)
                If d IsNot Nothing Then
                    Select Case CInt(Engine.ToNumber(style))
                        Case 111 : v = CDate(d).ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
                        Case 112 : v = CDate(d).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
                        Case 108 : v = CDate(d).ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                        Case 120 : v = CDate(d).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    End Select
                End If
            End If
            If t = "varchar" OrElse t = "nvarchar" OrElse t = "char" OrElse t = "nchar" Then t &= "(30)"
        End If
        Return Engine.Coerce(v, t)
    End Function

    Private Function DatePart(ByVal part As String, ByVal v As Object) As Object
        Dim d As Object = Engine.ToDate(v)
        If d Is Nothing Then Return Nothing
        Dim dt As Date = CDate(d)
        Select Case part.ToLower()
            Case "year", "yy", "yyyy" : Return CLng(dt.Year)
            Case "month", "mm", "m" : Return CLng(dt.Month)
            Case "day", "dd", "d" : Return CLng(dt.Day)
            Case "hour", "hh" : Return CLng(dt.Hour)
            Case "minute", "mi", "n" : Return CLng(dt.Minute)
            Case "weekday", "dw" : Return CLng(dt.DayOfWeek) + 1
            Case "dayofyear", "dy", "y" : Return CLng(dt.DayOfYear)
        End Select
        Return Nothing
    End Function

    Private Function DateAdd_(ByVal part As Object, ByVal n As Object, ByVal v As Object) As Object
        Dim d As Object = Engine.ToDate(v)
        If d Is Nothing OrElse IsNull(n) Then Return Nothing
        Dim k As Integer = CInt(Engine.ToNumber(n))
        Dim dt As Date = CDate(d)
        Select Case CStr(part).ToLower()
            Case "year", "yy", "yyyy" : dt = dt.AddYears(k)
            Case "month", "mm", "m" : dt = dt.AddMonths(k)
            Case "day", "dd", "d" : dt = dt.AddDays(k)
            Case "hour", "hh" : dt = dt.AddHours(k)
            Case "minute", "mi", "n" : dt = dt.AddMinutes(k)
            Case "second", "ss", "s" : dt = dt.AddSeconds(k)
        End Select
        Return Engine.DateText(dt)
    End Function

    Private Function DateDiff_(ByVal part As Object, ByVal a As Object, ByVal b As Object) As Object
        Dim x As Object = Engine.ToDate(a), y As Object = Engine.ToDate(b)
        If x Is Nothing OrElse y Is Nothing Then Return Nothing
        Dim d1 As Date = CDate(x), d2 As Date = CDate(y)
        Select Case CStr(part).ToLower()
            Case "year", "yy", "yyyy" : Return CLng(d2.Year - d1.Year)
            Case "month", "mm", "m" : Return CLng((d2.Year - d1.Year) * 12 + d2.Month - d1.Month)
            Case "hour", "hh" : Return CLng(Math.Floor((d2 - d1).TotalHours))
            Case "minute", "mi", "n" : Return CLng(Math.Floor((d2 - d1).TotalMinutes))
            Case Else : Return CLng((d2.Date - d1.Date).TotalDays)
        End Select
    End Function
End Module
