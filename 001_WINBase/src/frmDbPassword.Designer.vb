Partial Class frmDbPassword
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents txtPwd2 As System.Windows.Forms.TextBox
	Friend WithEvents txtPwd1 As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
	Friend WithEvents PanelConfirm As System.Windows.Forms.Panel
	Friend WithEvents butOK As MyXPButton.MyXPButton
	Friend WithEvents butCancel As MyXPButton.MyXPButton
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.CheckBox1 = New System.Windows.Forms.CheckBox
		Me.txtPwd1 = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.PanelConfirm = New System.Windows.Forms.Panel
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtPwd2 = New System.Windows.Forms.TextBox
		Me.butOK = New MyXPButton.MyXPButton
		Me.butCancel = New MyXPButton.MyXPButton
		Me.GroupBox1.SuspendLayout()
		Me.PanelConfirm.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.CheckBox1)
		Me.GroupBox1.Controls.Add(Me.txtPwd1)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.PanelConfirm)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(264, 160)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "請輸入備份資料檔案的密碼"
		'
		'CheckBox1
		'
		Me.CheckBox1.Checked = True
		Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBox1.Location = New System.Drawing.Point(16, 24)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(224, 24)
		Me.CheckBox1.TabIndex = 0
		Me.CheckBox1.Text = "備份檔案設定加密"
		'
		'txtPwd1
		'
		Me.txtPwd1.Location = New System.Drawing.Point(104, 56)
		Me.txtPwd1.MaxLength = 20
		Me.txtPwd1.Name = "txtPwd1"
		Me.txtPwd1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPwd1.Size = New System.Drawing.Size(112, 22)
		Me.txtPwd1.TabIndex = 1
		Me.txtPwd1.Text = ""
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 56)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(80, 24)
		Me.Label3.TabIndex = 60
		Me.Label3.Text = "密碼："
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'PanelConfirm
		'
		Me.PanelConfirm.Controls.Add(Me.Label6)
		Me.PanelConfirm.Controls.Add(Me.Label1)
		Me.PanelConfirm.Controls.Add(Me.txtPwd2)
		Me.PanelConfirm.Location = New System.Drawing.Point(8, 80)
		Me.PanelConfirm.Name = "PanelConfirm"
		Me.PanelConfirm.Size = New System.Drawing.Size(248, 72)
		Me.PanelConfirm.TabIndex = 63
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(8, 8)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(80, 24)
		Me.Label6.TabIndex = 59
		Me.Label6.Text = "確認密碼："
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 40)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(240, 32)
		Me.Label1.TabIndex = 61
		Me.Label1.Text = "請記住您所輸入的密碼，將來進行還原資料時須要輸入相同的密碼，才能順利執行"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'txtPwd2
		'
		Me.txtPwd2.Location = New System.Drawing.Point(96, 8)
		Me.txtPwd2.MaxLength = 20
		Me.txtPwd2.Name = "txtPwd2"
		Me.txtPwd2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPwd2.Size = New System.Drawing.Size(112, 22)
		Me.txtPwd2.TabIndex = 2
		Me.txtPwd2.Text = ""
		'
		'butOK
		'
		Me.butOK.AdjustImageLocation = New System.Drawing.Point(0, 0)
		Me.butOK.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
		Me.butOK.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
		Me.butOK.Location = New System.Drawing.Point(72, 176)
		Me.butOK.Name = "butOK"
		Me.butOK.Size = New System.Drawing.Size(64, 24)
		Me.butOK.TabIndex = 2
		Me.butOK.Text = "確定"
		'
		'butCancel
		'
		Me.butCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
		Me.butCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
		Me.butCancel.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
		Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.butCancel.Location = New System.Drawing.Point(144, 176)
		Me.butCancel.Name = "butCancel"
		Me.butCancel.Size = New System.Drawing.Size(64, 24)
		Me.butCancel.TabIndex = 3
		Me.butCancel.Text = "取消"
		'
		'frmDbPassword
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
		Me.BackColor = System.Drawing.Color.FromArgb(CType(229, Byte), CType(229, Byte), CType(229, Byte))
		Me.ClientSize = New System.Drawing.Size(282, 207)
		Me.ControlBox = False
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.butCancel)
		Me.Controls.Add(Me.butOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.Name = "frmDbPassword"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "密碼輸入"
		Me.GroupBox1.ResumeLayout(False)
		Me.PanelConfirm.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
