''' <summary>
''' Turns a SQL Server error number into a message a user can act on.
''' </summary>
Public Class ErrorCatch
    Public Function ShowErrorMsgBox(ByVal intNumber As Integer, ByVal strMessage As String) As String
        Select Case intNumber
            Case 2627, 2601
                Return "資料代號重複,無法存檔!!"
            Case 547
                Return "此資料已被其它單據使用,無法刪除或修改!!"
            Case Else
                Return strMessage
        End Select
    End Function
End Class
