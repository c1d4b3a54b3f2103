Option Strict Off
Option Explicit On
Public Class frmWait2

	Public Sub New(ByVal isRestore As Boolean)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Both images sit at the same spot, so only one is shown.
		pixBackup.Visible = Not isRestore
		pixRestore.Visible = isRestore
		If isRestore Then
			lbTitle.Text = "資料還原處理中..."
		End If
	End Sub

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

End Class
