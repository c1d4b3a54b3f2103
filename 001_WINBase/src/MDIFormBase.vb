''' <summary>
''' Offers an overridable CloseChild hook that does nothing unless a derived form overrides it.
''' </summary>
Public Class MDIFormBase

    Public Overridable Sub CloseChild()

    End Sub

End Class
