Partial Class frmSelectData
    Inherits QueryFormBase

    Friend WithEvents lvData As System.Windows.Forms.ListView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvData = New System.Windows.Forms.ListView
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvData
        '
        Me.lvData.FullRowSelect = True
        Me.lvData.HideSelection = False
        Me.lvData.Location = New System.Drawing.Point(8, 20)
        Me.lvData.MultiSelect = False
        Me.lvData.Name = "lvData"
        Me.lvData.Size = New System.Drawing.Size(392, 228)
        Me.lvData.TabIndex = 0
        Me.lvData.View = System.Windows.Forms.View.Details
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lvData)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 256)
        Me.GroupBox1.Text = "選取資料"
        '
        'frmSelectData
        '
        Me.ClientSize = New System.Drawing.Size(442, 315)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSelectData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "選取資料"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
