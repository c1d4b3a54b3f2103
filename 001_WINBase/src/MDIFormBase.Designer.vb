Partial Public Class MDIFormBase
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        '
        'MDIFormBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Name = "MDIFormBase"

    End Sub

End Class
