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
        c.CreateFunction(Of Object, Object)("tsql_space", Function(n) If(IsNull(n), Nothing, CObj(Space(CInt(Engine.ToNumber(n))))), True)
        c.CreateFunction(Of Object, Object)("tsql_year", Function(v) DatePart(v, True), True)
        c.CreateFunction(Of Object, Object)("tsql_month", Function(v) DatePart(v, False), True)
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

    ''' <summary>YEAR or MONTH of a date; NULL for NULL.</summary>
    Private Function DatePart(ByVal v As Object, ByVal year As Boolean) As Object
        Dim d As Object = Engine.ToDate(v)
        If d Is Nothing Then Return Nothing
        Return CLng(If(year, CDate(d).Year, CDate(d).Month))
    End Function

    Private Function ConvertTo(ByVal type As Object, ByVal v As Object, ByVal style As Object) As Object
        If IsNull(v) Then Return Nothing
        Dim t As String = CStr(type)
        If t.Contains("char") OrElse t.Contains("text") Then
            If TypeOf v Is String AndAlso Not IsNull(style) Then
                Dim d As Object = Engine.ToDate(v)
                ' Only style 111 is applied, and only to text that reads as a date; any other
                ' style leaves the value unformatted, whereas SQL Server formats each of its
                ' documented styles.
                If d IsNot Nothing AndAlso CInt(Engine.ToNumber(style)) = 111 Then v = CDate(d).ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
            End If
            If t = "varchar" OrElse t = "nvarchar" OrElse t = "char" OrElse t = "nchar" Then t &= "(30)"
        End If
        Return Engine.Coerce(v, t)
    End Function
End Module
