<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClsCustomer
    Inherits WINBase.QueryFormBase

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboEndCustomerID As System.Windows.Forms.ComboBox
    Friend WithEvents cboBegCustomerID As System.Windows.Forms.ComboBox
    Friend WithEvents txEndID As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txBegID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboEndCustomerID = New System.Windows.Forms.ComboBox
        Me.cboBegCustomerID = New System.Windows.Forms.ComboBox
        Me.txEndID = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txBegID = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(344, 120)
        Me.bnCancel.Name = "bnCancel"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(256, 120)
        Me.bnOK.Name = "bnOK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboEndCustomerID)
        Me.GroupBox1.Controls.Add(Me.cboBegCustomerID)
        Me.GroupBox1.Controls.Add(Me.txEndID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txBegID)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 96)
        Me.GroupBox1.Text = "設定清除條件"
        '
        'cboEndCustomerID
        '
        Me.cboEndCustomerID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboEndCustomerID.Location = New System.Drawing.Point(364, 36)
        Me.cboEndCustomerID.Name = "cboEndCustomerID"
        Me.cboEndCustomerID.Size = New System.Drawing.Size(20, 23)
        Me.cboEndCustomerID.TabIndex = 151
        Me.cboEndCustomerID.TabStop = False
        '
        'cboBegCustomerID
        '
        Me.cboBegCustomerID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboBegCustomerID.Location = New System.Drawing.Point(212, 36)
        Me.cboBegCustomerID.Name = "cboBegCustomerID"
        Me.cboBegCustomerID.Size = New System.Drawing.Size(20, 23)
        Me.cboBegCustomerID.TabIndex = 150
        Me.cboBegCustomerID.TabStop = False
        '
        'txEndID
        '
        Me.txEndID.Location = New System.Drawing.Point(264, 36)
        Me.txEndID.MaxLength = 8
        Me.txEndID.Name = "txEndID"
        Me.txEndID.TabIndex = 147
        Me.txEndID.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(232, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 149
        Me.Label2.Text = "～"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txBegID
        '
        Me.txBegID.Location = New System.Drawing.Point(112, 36)
        Me.txBegID.MaxLength = 8
        Me.txBegID.Name = "txBegID"
        Me.txBegID.TabIndex = 146
        Me.txBegID.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 23)
        Me.Label1.TabIndex = 148
        Me.Label1.Text = "客戶編號"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmClsCustomer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(442, 155)
        Me.Name = "frmClsCustomer"
        Me.Text = "客戶資料清檔"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
