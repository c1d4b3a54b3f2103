Partial Class frmClsAccountPayable
    Inherits WINBase.QueryFormBase

    'Form 覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txEndDate As System.Windows.Forms.TextBox
    Friend WithEvents txEndID As System.Windows.Forms.TextBox
    Friend WithEvents txBegID As System.Windows.Forms.TextBox
    Friend WithEvents txBegDate As System.Windows.Forms.TextBox
    Friend WithEvents cboEndPaymentID As System.Windows.Forms.ComboBox
    Friend WithEvents cboBegPaymentID As System.Windows.Forms.ComboBox
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtBegDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPaymentID As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPayDate As System.Windows.Forms.Label

    'Windows Form 設計工具所需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txEndDate = New System.Windows.Forms.TextBox()
        Me.txEndID = New System.Windows.Forms.TextBox()
        Me.txBegID = New System.Windows.Forms.TextBox()
        Me.txBegDate = New System.Windows.Forms.TextBox()
        Me.cboEndPaymentID = New System.Windows.Forms.ComboBox()
        Me.cboBegPaymentID = New System.Windows.Forms.ComboBox()
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker()
        Me.dtBegDate = New System.Windows.Forms.DateTimePicker()
        Me.lbPaymentID = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPayDate = New System.Windows.Forms.Label()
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
        Me.GroupBox1.Controls.Add(Me.txEndDate)
        Me.GroupBox1.Controls.Add(Me.txEndID)
        Me.GroupBox1.Controls.Add(Me.txBegID)
        Me.GroupBox1.Controls.Add(Me.txBegDate)
        Me.GroupBox1.Controls.Add(Me.cboEndPaymentID)
        Me.GroupBox1.Controls.Add(Me.cboBegPaymentID)
        Me.GroupBox1.Controls.Add(Me.dtEndDate)
        Me.GroupBox1.Controls.Add(Me.dtBegDate)
        Me.GroupBox1.Controls.Add(Me.lbPaymentID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblPayDate)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 120)
        Me.GroupBox1.Text = "設定清除條件"
        '
        'txEndDate
        '
        Me.txEndDate.Location = New System.Drawing.Point(252, 32)
        Me.txEndDate.MaxLength = 10
        Me.txEndDate.Name = "txEndDate"
        Me.txEndDate.Size = New System.Drawing.Size(102, 23)
        Me.txEndDate.TabIndex = 118
        Me.txEndDate.Text = ""
        '
        'txEndID
        '
        Me.txEndID.Location = New System.Drawing.Point(252, 64)
        Me.txEndID.MaxLength = 10
        Me.txEndID.Name = "txEndID"
        Me.txEndID.Size = New System.Drawing.Size(102, 23)
        Me.txEndID.TabIndex = 120
        Me.txEndID.Text = ""
        '
        'txBegID
        '
        Me.txBegID.Location = New System.Drawing.Point(100, 64)
        Me.txBegID.MaxLength = 10
        Me.txBegID.Name = "txBegID"
        Me.txBegID.Size = New System.Drawing.Size(102, 23)
        Me.txBegID.TabIndex = 119
        Me.txBegID.Text = ""
        '
        'txBegDate
        '
        Me.txBegDate.Location = New System.Drawing.Point(100, 32)
        Me.txBegDate.MaxLength = 10
        Me.txBegDate.Name = "txBegDate"
        Me.txBegDate.Size = New System.Drawing.Size(102, 23)
        Me.txBegDate.TabIndex = 117
        Me.txBegDate.Text = ""
        '
        'cboEndPaymentID
        '
        Me.cboEndPaymentID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboEndPaymentID.Location = New System.Drawing.Point(352, 64)
        Me.cboEndPaymentID.Name = "cboEndPaymentID"
        Me.cboEndPaymentID.Size = New System.Drawing.Size(20, 23)
        Me.cboEndPaymentID.TabIndex = 128
        Me.cboEndPaymentID.TabStop = False
        '
        'cboBegPaymentID
        '
        Me.cboBegPaymentID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboBegPaymentID.Location = New System.Drawing.Point(200, 64)
        Me.cboBegPaymentID.Name = "cboBegPaymentID"
        Me.cboBegPaymentID.Size = New System.Drawing.Size(20, 23)
        Me.cboBegPaymentID.TabIndex = 127
        Me.cboBegPaymentID.TabStop = False
        '
        'dtEndDate
        '
        Me.dtEndDate.Location = New System.Drawing.Point(252, 32)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(120, 23)
        Me.dtEndDate.TabIndex = 126
        '
        'dtBegDate
        '
        Me.dtBegDate.Location = New System.Drawing.Point(100, 32)
        Me.dtBegDate.Name = "dtBegDate"
        Me.dtBegDate.Size = New System.Drawing.Size(120, 23)
        Me.dtBegDate.TabIndex = 125
        '
        'lbPaymentID
        '
        Me.lbPaymentID.Location = New System.Drawing.Point(36, 64)
        Me.lbPaymentID.Name = "lbPaymentID"
        Me.lbPaymentID.Size = New System.Drawing.Size(64, 24)
        Me.lbPaymentID.TabIndex = 124
        Me.lbPaymentID.Text = "付款單號"
        Me.lbPaymentID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(220, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 123
        Me.Label2.Text = "～"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(220, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 24)
        Me.Label1.TabIndex = 122
        Me.Label1.Text = "～"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPayDate
        '
        Me.lblPayDate.Location = New System.Drawing.Point(36, 32)
        Me.lblPayDate.Name = "lblPayDate"
        Me.lblPayDate.Size = New System.Drawing.Size(64, 24)
        Me.lblPayDate.TabIndex = 121
        Me.lblPayDate.Text = "付款日期"
        Me.lblPayDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmClsAccountPayable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(442, 179)
        Me.Name = "frmClsAccountPayable"
        Me.Text = "付款沖帳資料清檔"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
