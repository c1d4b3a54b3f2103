' Dialog that asks for an optional password, which the caller reads through Password and
' EnablePassword after it closes with OK. Built for a restore, it hides the confirmation panel on
' load and accepts the first entry as is; otherwise both entries must match.
Option Strict Off
Option Explicit On
Imports MyXPButton
Public Class frmDbPassword

	Public Sub New(ByVal runRestore As Boolean)
		MyBase.New()

		IsRestore = runRestore

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	''' <summary>
	''' Only the Boolean constructor sets this; the parameterless one leaves it False, giving the
	''' two-entry confirm mode.
	''' </summary>
	Dim IsRestore As Boolean = False
	Private _Password As String
	Public ReadOnly Property [Password]() As String
		Get
			Return _Password
		End Get
	End Property

	Public ReadOnly Property [EnablePassword]() As Boolean
		Get
			Return Me.CheckBox1.Checked
		End Get
	End Property

	Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
		' With the box unchecked the dialog still closes with OK but _Password stays Nothing, so
		' callers should check EnablePassword first.
		If Me.CheckBox1.Checked Then
			If Me.txtPwd1.Text.Length = 0 Then
				MessageBox.Show("請輸入確認密碼", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Me.txtPwd1.Focus()
				Exit Sub
			End If
			If Not IsRestore Then
				' On a mismatch DialogResult is not set, so the form stays open for another try.
				If Me.txtPwd1.Text = Me.txtPwd2.Text Then
					_Password = Me.txtPwd1.Text
					Me.DialogResult = Windows.Forms.DialogResult.OK
				Else
					MessageBox.Show("確認密碼輸入不正確", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Me.txtPwd2.Focus()
					Me.txtPwd2.SelectAll()
				End If
			Else
				_Password = Me.txtPwd1.Text
				Me.DialogResult = Windows.Forms.DialogResult.OK
			End If
		Else
			Me.DialogResult = Windows.Forms.DialogResult.OK
		End If
	End Sub

	Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
		Me.txtPwd1.Enabled = Me.CheckBox1.Checked
		Me.txtPwd2.Enabled = Me.CheckBox1.Checked
	End Sub

	Private Sub frmDbPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The fixed sizes shrink the form and move both buttons up into the space left by the
		' hidden PanelConfirm.
		If IsRestore Then
			PanelConfirm.Visible = False
			GroupBox1.Height = 88
			butOK.Top = 104
			butCancel.Top = 104
			Me.Height = 160
		End If
	End Sub
End Class
