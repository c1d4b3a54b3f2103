Partial Public Class PrintFormBase
    Inherits FormBase

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' 為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Protected Friend WithEvents bnOK As MyXPButton.MyXPButton
    Protected Friend WithEvents bnCancel As MyXPButton.MyXPButton
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mCancel As System.Windows.Forms.MenuItem
    Friend WithEvents mOK As System.Windows.Forms.MenuItem

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bnOK = New MyXPButton.MyXPButton()
        Me.bnCancel = New MyXPButton.MyXPButton()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mOK = New System.Windows.Forms.MenuItem()
        Me.mCancel = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(384, 232)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "設定列印條件"
        '
        'bnOK
        '
        Me.bnOK.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnOK.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnOK.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.bnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnOK.Location = New System.Drawing.Point(232, 256)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(80, 26)
        Me.bnOK.TabIndex = 13
        Me.bnOK.Text = "確定(&Y)"
        '
        'bnCancel
        '
        Me.bnCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnCancel.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.bnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(320, 256)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(80, 26)
        Me.bnCancel.TabIndex = 14
        Me.bnCancel.Text = "取消(&Z)"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mOK, Me.mCancel})
        Me.MenuItem1.ShowShortcut = False
        Me.MenuItem1.Text = ""
        Me.MenuItem1.Visible = False
        '
        'mOK
        '
        Me.mOK.Index = 0
        Me.mOK.Text = "確定"
        '
        'mCancel
        '
        Me.mCancel.Index = 1
        Me.mCancel.Text = "取消"
        '
        'PrintFormBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(418, 291)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bnOK)
        Me.Controls.Add(Me.bnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "PrintFormBase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PrintFormBase"
        Me.ResumeLayout(False)

    End Sub

End Class
