' Holds standalone helpers: one reads the connection string from application settings, and the
' rest increment the trailing number of a code, build a compact date, pad a string with zeros,
' format a date string and round a number. The methods share no state and can be called in any
' order.
Imports System.Configuration
Public Class Utility

    ''' <summary>
    ''' 設定Connection字串(預設)
    ''' </summary>
    ''' <value>設定Connection字串(預設)</value>
    Public Shared ReadOnly Property DefaultConnDBString() As String
        Get
            ' Reads the "ConnectSQLString" key from appSettings; a missing key yields Nothing.
            Return ConfigurationSettings.AppSettings("ConnectSQLString")
        End Get
    End Property
    
#Region "Internal Functions"

    ''' <summary>
    ''' 自動加1
    ''' </summary>
    ''' <param name="xNumber">輸入字串</param>
    ''' <returns>執行結果</returns>
    Friend Function AutoIncreseNo(ByVal xNumber As String) As String

        Dim xLen As Integer
        Dim xStr As String
        Dim sStr As String

        xNumber = Trim(xNumber)
        xLen = Len(xNumber)
        ' Empty input, or input with no digits at all, exits and returns Nothing.
        If xLen < 1 Then Exit Function
        xStr = Mid(xNumber, xLen, 1)

        ' Strips trailing non-digits first, so "AB12X" is treated as "AB12".
        Do While Not (xStr >= "0" And xStr <= "9")
            xNumber = Left(xNumber, xLen - 1)
            xLen = Len(xNumber)
            If xLen < 1 Then Exit Function
            xStr = Mid(xNumber, xLen, 1)
        Loop
        sStr = xNumber

        ' Carries from the rightmost digit leftward: Str(10) is " 10", so a 9 becomes 0 and the
        ' next digit is raised, e.g. "A19" gives "A20".
        Do While xLen >= 1
            xStr = Mid(xNumber, xLen, 1)
            If xStr >= "0" And xStr <= "9" Then
                Mid(xNumber, xLen, 1) = Right(Str(Val(xStr) + 1), 1)
                If xStr = "9" Then
                    xLen = xLen - 1
                Else
                    xLen = 0
                End If
            Else
                xLen = 0
            End If
        Loop

        ' If every digit rolled over, e.g. "A99" becomes "A00", which compares no greater than
        ' "A99", so the result is "A990".
        If xNumber <= sStr Then xNumber = sStr & "0"
        AutoIncreseNo = xNumber

    End Function

    ''' <summary>
    ''' 日期轉字串
    ''' </summary>
    ''' <param name="Value">輸入日期</param>
    ''' <returns>執行結果</returns>
    Friend Function AutoDateToString(ByVal Value As Date) As String
        Dim myYear As String
        Dim myMonth As String
        Dim myDay As String

        myYear = CStr(Value.Year)
        myMonth = CStr(Value.Month)
        myDay = CStr(Value.Day)

        ' Pads month and day to two digits so the result is always yyyyMMdd, e.g. month 3 becomes
        ' "03".
        If myMonth.Length = 1 Then myMonth = "0" + myMonth
        If myDay.Length = 1 Then myDay = "0" + myDay

        Return myYear + myMonth + myDay

    End Function

    ''' <summary>
    ''' 補滿0到特定位數
    ''' </summary>
    ''' <param name="Value">輸入字串</param>
    ''' <param name="MaxLength">指定長度</param>
    ''' <returns>執行結果</returns>
    Friend Function FullString(ByVal Value As String, ByVal MaxLength As Integer) As String
        Dim i As Integer
        ' Only shorter values change: "12" with MaxLength 5 gets zeros at positions 3 and 4, then
        ' a final "1", giving "12001".
        If Value.Length <= MaxLength - 1 Then
            For i = 1 To MaxLength - 1
                If i > Value.Length Then Value = Value + "0"
            Next
            Value += "1"
        End If
        Return Value
    End Function

#End Region

#Region "Public Functions"
    ''' <summary>
    ''' 顯示日期格式
    ''' </summary>
    ''' <param name="Value">輸入資料</param>
    ''' <returns>字串</returns>
    Public Function FormatDateString(ByVal Value As String) As String
        ' CDate throws if Value cannot be parsed as a date.
        Return Format(CDate(Value), "yyyy/MM/dd")
    End Function

    ''' <summary>
    ''' 四捨五入
    ''' </summary>
    ''' <param name="Value">輸入資料</param>
    ''' <returns>數值</returns>
    Public Function RoundValue(ByVal Value As Double, Optional ByVal myDecimal As Integer = 0) As Double
        Dim Shu& 'Decimal 小數點後位數 (0.01, 0.001...都是)
        Dim n#
        n = Value
        If Value <> 0 Then
            Shu = CLng(10 ^ myDecimal)
            ' A negative myDecimal gives CLng of a fraction, which is 0, so Shu falls back to 1.
            If Shu <= (1 / 1000000) Then Shu = 1
            ' Int floors, so with 2 decimals 2.345 becomes 235.0000001, then 235, then 2.35.
            n = Int(Value * Shu + 0.5000001) / Shu
        End If
        Return n
    End Function

#End Region

End Class
