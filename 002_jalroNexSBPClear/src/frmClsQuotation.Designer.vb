Partial Class frmClsQuotation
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

    Friend WithEvents txEndQuotationNo As System.Windows.Forms.TextBox
    Friend WithEvents txEndDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txBegQuotationNo As System.Windows.Forms.TextBox
    Friend WithEvents cboEndQuotationNo As System.Windows.Forms.ComboBox
    Friend WithEvents lbQuotationNo As System.Windows.Forms.Label
    Friend WithEvents cboBegQuotationNo As System.Windows.Forms.ComboBox
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtBegDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblQuotationDate As System.Windows.Forms.Label
    Friend WithEvents txBegDate As System.Windows.Forms.TextBox
#End Region

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txEndQuotationNo = New System.Windows.Forms.TextBox
        Me.txEndDate = New System.Windows.Forms.TextBox
        Me.txBegDate = New System.Windows.Forms.TextBox
        Me.txBegQuotationNo = New System.Windows.Forms.TextBox
        Me.cboEndQuotationNo = New System.Windows.Forms.ComboBox
        Me.cboBegQuotationNo = New System.Windows.Forms.ComboBox
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.dtBegDate = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblQuotationDate = New System.Windows.Forms.Label
        Me.lbQuotationNo = New System.Windows.Forms.Label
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
        Me.GroupBox1.Controls.Add(Me.txEndQuotationNo)
        Me.GroupBox1.Controls.Add(Me.txEndDate)
        Me.GroupBox1.Controls.Add(Me.txBegDate)
        Me.GroupBox1.Controls.Add(Me.txBegQuotationNo)
        Me.GroupBox1.Controls.Add(Me.cboEndQuotationNo)
        Me.GroupBox1.Controls.Add(Me.cboBegQuotationNo)
        Me.GroupBox1.Controls.Add(Me.dtEndDate)
        Me.GroupBox1.Controls.Add(Me.dtBegDate)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblQuotationDate)
        Me.GroupBox1.Controls.Add(Me.lbQuotationNo)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 120)
        Me.GroupBox1.Text = "設定清除條件"
        '
        'txEndQuotationNo
        '
        Me.txEndQuotationNo.Location = New System.Drawing.Point(252, 64)
        Me.txEndQuotationNo.MaxLength = 10
        Me.txEndQuotationNo.Name = "txEndQuotationNo"
        Me.txEndQuotationNo.Size = New System.Drawing.Size(102, 23)
        Me.txEndQuotationNo.TabIndex = 121
        Me.txEndQuotationNo.Text = ""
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
        'txBegQuotationNo
        '
        Me.txBegQuotationNo.Location = New System.Drawing.Point(100, 64)
        Me.txBegQuotationNo.MaxLength = 10
        Me.txBegQuotationNo.Name = "txBegQuotationNo"
        Me.txBegQuotationNo.Size = New System.Drawing.Size(102, 23)
        Me.txBegQuotationNo.TabIndex = 120
        Me.txBegQuotationNo.Text = ""
        '
        'cboEndQuotationNo
        '
        Me.cboEndQuotationNo.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboEndQuotationNo.Location = New System.Drawing.Point(352, 64)
        Me.cboEndQuotationNo.Name = "cboEndQuotationNo"
        Me.cboEndQuotationNo.Size = New System.Drawing.Size(20, 23)
        Me.cboEndQuotationNo.TabIndex = 129
        Me.cboEndQuotationNo.TabStop = False
        '
        'cboBegQuotationNo
        '
        Me.cboBegQuotationNo.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboBegQuotationNo.Location = New System.Drawing.Point(200, 64)
        Me.cboBegQuotationNo.Name = "cboBegQuotationNo"
        Me.cboBegQuotationNo.Size = New System.Drawing.Size(20, 23)
        Me.cboBegQuotationNo.TabIndex = 128
        Me.cboBegQuotationNo.TabStop = False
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
        'lblQuotationDate
        '
        Me.lblQuotationDate.Location = New System.Drawing.Point(36, 32)
        Me.lblQuotationDate.Name = "lblQuotationDate"
        Me.lblQuotationDate.Size = New System.Drawing.Size(64, 24)
        Me.lblQuotationDate.TabIndex = 123
        Me.lblQuotationDate.Text = "報價日期"
        Me.lblQuotationDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbQuotationNo
        '
        Me.lbQuotationNo.Location = New System.Drawing.Point(36, 64)
        Me.lbQuotationNo.Name = "lbQuotationNo"
        Me.lbQuotationNo.Size = New System.Drawing.Size(64, 24)
        Me.lbQuotationNo.TabIndex = 122
        Me.lbQuotationNo.Text = "報價單號"
        Me.lbQuotationNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmClsQuotation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(442, 179)
        Me.Name = "frmClsQuotation"
        Me.Text = "報價單資料清檔"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
