''' <summary>
''' The user running the program, written into the documents' user columns.
''' </summary>
Public Class SecUser
    Public Shared Function GetUserName() As String
        Return Environment.UserName
    End Function
End Class
