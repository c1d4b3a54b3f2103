Partial Class frmClsDelivery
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

    Friend WithEvents txEndDeliveryID As System.Windows.Forms.TextBox
    Friend WithEvents txEndDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txBegDeliveryID As System.Windows.Forms.TextBox
    Friend WithEvents cboEndDeliveryID As System.Windows.Forms.ComboBox
    Friend WithEvents lbDeliveryID As System.Windows.Forms.Label
    Friend WithEvents cboBegDeliveryID As System.Windows.Forms.ComboBox
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtBegDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDeliveryDate As System.Windows.Forms.Label
    Friend WithEvents txBegDate As System.Windows.Forms.TextBox
#End Region

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txEndDeliveryID = New System.Windows.Forms.TextBox
        Me.txEndDate = New System.Windows.Forms.TextBox
        Me.txBegDate = New System.Windows.Forms.TextBox
        Me.txBegDeliveryID = New System.Windows.Forms.TextBox
        Me.cboEndDeliveryID = New System.Windows.Forms.ComboBox
        Me.cboBegDeliveryID = New System.Windows.Forms.ComboBox
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.dtBegDate = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblDeliveryDate = New System.Windows.Forms.Label
        Me.lbDeliveryID = New System.Windows.Forms.Label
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
        Me.GroupBox1.Controls.Add(Me.txEndDeliveryID)
        Me.GroupBox1.Controls.Add(Me.txEndDate)
        Me.GroupBox1.Controls.Add(Me.txBegDate)
        Me.GroupBox1.Controls.Add(Me.txBegDeliveryID)
        Me.GroupBox1.Controls.Add(Me.cboEndDeliveryID)
        Me.GroupBox1.Controls.Add(Me.cboBegDeliveryID)
        Me.GroupBox1.Controls.Add(Me.dtEndDate)
        Me.GroupBox1.Controls.Add(Me.dtBegDate)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblDeliveryDate)
        Me.GroupBox1.Controls.Add(Me.lbDeliveryID)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 120)
        Me.GroupBox1.Text = "設定清除條件"
        '
        'txEndDeliveryID
        '
        Me.txEndDeliveryID.Location = New System.Drawing.Point(252, 64)
        Me.txEndDeliveryID.MaxLength = 10
        Me.txEndDeliveryID.Name = "txEndDeliveryID"
        Me.txEndDeliveryID.Size = New System.Drawing.Size(102, 23)
        Me.txEndDeliveryID.TabIndex = 121
        Me.txEndDeliveryID.Text = ""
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
        'txBegDeliveryID
        '
        Me.txBegDeliveryID.Location = New System.Drawing.Point(100, 64)
        Me.txBegDeliveryID.MaxLength = 10
        Me.txBegDeliveryID.Name = "txBegDeliveryID"
        Me.txBegDeliveryID.Size = New System.Drawing.Size(102, 23)
        Me.txBegDeliveryID.TabIndex = 120
        Me.txBegDeliveryID.Text = ""
        '
        'cboEndDeliveryID
        '
        Me.cboEndDeliveryID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboEndDeliveryID.Location = New System.Drawing.Point(352, 64)
        Me.cboEndDeliveryID.Name = "cboEndDeliveryID"
        Me.cboEndDeliveryID.Size = New System.Drawing.Size(20, 23)
        Me.cboEndDeliveryID.TabIndex = 129
        Me.cboEndDeliveryID.TabStop = False
        '
        'cboBegDeliveryID
        '
        Me.cboBegDeliveryID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboBegDeliveryID.Location = New System.Drawing.Point(200, 64)
        Me.cboBegDeliveryID.Name = "cboBegDeliveryID"
        Me.cboBegDeliveryID.Size = New System.Drawing.Size(20, 23)
        Me.cboBegDeliveryID.TabIndex = 128
        Me.cboBegDeliveryID.TabStop = False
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
        'lblDeliveryDate
        '
        Me.lblDeliveryDate.Location = New System.Drawing.Point(36, 32)
        Me.lblDeliveryDate.Name = "lblDeliveryDate"
        Me.lblDeliveryDate.Size = New System.Drawing.Size(64, 24)
        Me.lblDeliveryDate.TabIndex = 123
        Me.lblDeliveryDate.Text = "銷貨日期"
        Me.lblDeliveryDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbDeliveryID
        '
        Me.lbDeliveryID.Location = New System.Drawing.Point(36, 64)
        Me.lbDeliveryID.Name = "lbDeliveryID"
        Me.lbDeliveryID.Size = New System.Drawing.Size(64, 24)
        Me.lbDeliveryID.TabIndex = 122
        Me.lbDeliveryID.Text = "銷貨單號"
        Me.lbDeliveryID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmClsDelivery
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(442, 179)
        Me.Name = "frmClsDelivery"
        Me.Text = "銷貨單資料清檔"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
