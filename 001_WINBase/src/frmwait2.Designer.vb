Partial Class frmWait2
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
	Friend WithEvents pixBackup As System.Windows.Forms.PictureBox
	Friend WithEvents pixRestore As System.Windows.Forms.PictureBox
	Friend WithEvents lbTitle As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWait2))
		Me.pixBackup = New System.Windows.Forms.PictureBox
		Me.pixRestore = New System.Windows.Forms.PictureBox
		Me.lbTitle = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'pixBackup
		'
		Me.pixBackup.Image = CType(resources.GetObject("pixBackup.Image"), System.Drawing.Image)
		Me.pixBackup.Location = New System.Drawing.Point(0, 0)
		Me.pixBackup.Name = "pixBackup"
		Me.pixBackup.Size = New System.Drawing.Size(350, 80)
		Me.pixBackup.TabIndex = 3
		Me.pixBackup.TabStop = False
		'
		'pixRestore
		'
		Me.pixRestore.Image = CType(resources.GetObject("pixRestore.Image"), System.Drawing.Image)
		Me.pixRestore.Location = New System.Drawing.Point(0, 0)
		Me.pixRestore.Name = "pixRestore"
		Me.pixRestore.Size = New System.Drawing.Size(350, 80)
		Me.pixRestore.TabIndex = 4
		Me.pixRestore.TabStop = False
		Me.pixRestore.Visible = False
		'
		'lbTitle
		'
		Me.lbTitle.BackColor = System.Drawing.Color.White
		Me.lbTitle.Location = New System.Drawing.Point(72, 32)
		Me.lbTitle.Name = "lbTitle"
		Me.lbTitle.Size = New System.Drawing.Size(208, 16)
		Me.lbTitle.TabIndex = 5
		Me.lbTitle.Text = "資料備份處理中..."
		Me.lbTitle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'frmWait2
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
		Me.BackColor = System.Drawing.Color.FromArgb(CType(229, Byte), CType(229, Byte), CType(229, Byte))
		Me.ClientSize = New System.Drawing.Size(350, 79)
		Me.ControlBox = False
		Me.Controls.Add(Me.lbTitle)
		Me.Controls.Add(Me.pixBackup)
		Me.Controls.Add(Me.pixRestore)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "frmWait2"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "請稍候"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

End Class
