Partial Class frmClsPurchase
    Inherits WINBase.QueryFormBase

#Region " Windows Form Designer generated code "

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

    Friend WithEvents txEndPurchaseID As System.Windows.Forms.TextBox
    Friend WithEvents txEndDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txBegPurchaseID As System.Windows.Forms.TextBox
    Friend WithEvents cboEndPurchaseID As System.Windows.Forms.ComboBox
    Friend WithEvents lbPurchaseID As System.Windows.Forms.Label
    Friend WithEvents cboBegPurchaseID As System.Windows.Forms.ComboBox
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtBegDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblPurchaseDate As System.Windows.Forms.Label
    Friend WithEvents txBegDate As System.Windows.Forms.TextBox
#End Region

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txEndPurchaseID = New System.Windows.Forms.TextBox
        Me.txEndDate = New System.Windows.Forms.TextBox
        Me.txBegDate = New System.Windows.Forms.TextBox
        Me.txBegPurchaseID = New System.Windows.Forms.TextBox
        Me.cboEndPurchaseID = New System.Windows.Forms.ComboBox
        Me.cboBegPurchaseID = New System.Windows.Forms.ComboBox
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.dtBegDate = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPurchaseDate = New System.Windows.Forms.Label
        Me.lbPurchaseID = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(344, 144)
        Me.bnCancel.Name = "bnCancel"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(256, 144)
        Me.bnOK.Name = "bnOK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txEndPurchaseID)
        Me.GroupBox1.Controls.Add(Me.txEndDate)
        Me.GroupBox1.Controls.Add(Me.txBegDate)
        Me.GroupBox1.Controls.Add(Me.txBegPurchaseID)
        Me.GroupBox1.Controls.Add(Me.cboEndPurchaseID)
        Me.GroupBox1.Controls.Add(Me.cboBegPurchaseID)
        Me.GroupBox1.Controls.Add(Me.dtEndDate)
        Me.GroupBox1.Controls.Add(Me.dtBegDate)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblPurchaseDate)
        Me.GroupBox1.Controls.Add(Me.lbPurchaseID)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 120)
        Me.GroupBox1.Text = "設定清除條件"
        '
        'txEndPurchaseID
        '
        Me.txEndPurchaseID.Location = New System.Drawing.Point(252, 64)
        Me.txEndPurchaseID.MaxLength = 10
        Me.txEndPurchaseID.Name = "txEndPurchaseID"
        Me.txEndPurchaseID.Size = New System.Drawing.Size(102, 23)
        Me.txEndPurchaseID.TabIndex = 121
        Me.txEndPurchaseID.Text = ""
        '
        'txEndDate
        '
        Me.txEndDate.Location = New System.Drawing.Point(252, 32)
        Me.txEndDate.MaxLength = 10
        Me.txEndDate.Name = "txEndDate"
        Me.txEndDate.Size = New System.Drawing.Size(102, 23)
        Me.txEndDate.TabIndex = 119
        Me.txEndDate.Text = ""
        '
        'txBegDate
        '
        Me.txBegDate.Location = New System.Drawing.Point(100, 32)
        Me.txBegDate.MaxLength = 10
        Me.txBegDate.Name = "txBegDate"
        Me.txBegDate.Size = New System.Drawing.Size(102, 23)
        Me.txBegDate.TabIndex = 118
        Me.txBegDate.Text = ""
        '
        'txBegPurchaseID
        '
        Me.txBegPurchaseID.Location = New System.Drawing.Point(100, 64)
        Me.txBegPurchaseID.MaxLength = 10
        Me.txBegPurchaseID.Name = "txBegPurchaseID"
        Me.txBegPurchaseID.Size = New System.Drawing.Size(102, 23)
        Me.txBegPurchaseID.TabIndex = 120
        Me.txBegPurchaseID.Text = ""
        '
        'cboEndPurchaseID
        '
        Me.cboEndPurchaseID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboEndPurchaseID.Location = New System.Drawing.Point(352, 64)
        Me.cboEndPurchaseID.Name = "cboEndPurchaseID"
        Me.cboEndPurchaseID.Size = New System.Drawing.Size(20, 23)
        Me.cboEndPurchaseID.TabIndex = 129
        Me.cboEndPurchaseID.TabStop = False
        '
        'cboBegPurchaseID
        '
        Me.cboBegPurchaseID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboBegPurchaseID.Location = New System.Drawing.Point(200, 64)
        Me.cboBegPurchaseID.Name = "cboBegPurchaseID"
        Me.cboBegPurchaseID.Size = New System.Drawing.Size(20, 23)
        Me.cboBegPurchaseID.TabIndex = 128
        Me.cboBegPurchaseID.TabStop = False
        '
        'dtEndDate
        '
        Me.dtEndDate.Location = New System.Drawing.Point(252, 32)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(120, 23)
        Me.dtEndDate.TabIndex = 127
        '
        'dtBegDate
        '
        Me.dtBegDate.Location = New System.Drawing.Point(100, 32)
        Me.dtBegDate.Name = "dtBegDate"
        Me.dtBegDate.Size = New System.Drawing.Size(120, 23)
        Me.dtBegDate.TabIndex = 126
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(220, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 125
        Me.Label2.Text = "～"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(220, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 24)
        Me.Label1.TabIndex = 124
        Me.Label1.Text = "～"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPurchaseDate
        '
        Me.lblPurchaseDate.Location = New System.Drawing.Point(36, 32)
        Me.lblPurchaseDate.Name = "lblPurchaseDate"
        Me.lblPurchaseDate.Size = New System.Drawing.Size(64, 24)
        Me.lblPurchaseDate.TabIndex = 123
        Me.lblPurchaseDate.Text = "進貨日期"
        Me.lblPurchaseDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbPurchaseID
        '
        Me.lbPurchaseID.Location = New System.Drawing.Point(36, 64)
        Me.lbPurchaseID.Name = "lbPurchaseID"
        Me.lbPurchaseID.Size = New System.Drawing.Size(64, 24)
        Me.lbPurchaseID.TabIndex = 122
        Me.lbPurchaseID.Text = "進貨單號"
        Me.lbPurchaseID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmClsPurchase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(442, 179)
        Me.Name = "frmClsPurchase"
        Me.Text = "進貨單資料清檔"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
