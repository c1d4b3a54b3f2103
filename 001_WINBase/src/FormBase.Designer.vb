Partial Class FormBase
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Visual Basic .NET 將為下列程序所需。
    Private components As System.ComponentModel.IContainer

    '請勿使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'FormBasevb
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(229, Byte), CType(229, Byte), CType(229, Byte))
        Me.ClientSize = New System.Drawing.Size(344, 245)
        Me.Font = New System.Drawing.Font("新細明體", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Name = "FormBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FormBasevb"

    End Sub
End Class
