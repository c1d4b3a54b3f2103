Partial Class frmClsSupplier
    Inherits WINBase.QueryFormBase

    '覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txEndID As System.Windows.Forms.TextBox
    Friend WithEvents txBegID As System.Windows.Forms.TextBox
    Friend WithEvents cboEndSupplierID As System.Windows.Forms.ComboBox
    Friend WithEvents cboBegSupplierID As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    '注意: 以下的程序為 Windows Form 設計工具所需要的
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txEndID = New System.Windows.Forms.TextBox()
        Me.txBegID = New System.Windows.Forms.TextBox()
        Me.cboEndSupplierID = New System.Windows.Forms.ComboBox()
        Me.cboBegSupplierID = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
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
        Me.GroupBox1.Controls.Add(Me.txEndID)
        Me.GroupBox1.Controls.Add(Me.txBegID)
        Me.GroupBox1.Controls.Add(Me.cboEndSupplierID)
        Me.GroupBox1.Controls.Add(Me.cboBegSupplierID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 96)
        Me.GroupBox1.Text = "設定清除條件"
        '
        'txEndID
        '
        Me.txEndID.Location = New System.Drawing.Point(264, 36)
        Me.txEndID.MaxLength = 8
        Me.txEndID.Name = "txEndID"
        Me.txEndID.Size = New System.Drawing.Size(102, 23)
        Me.txEndID.TabIndex = 154
        Me.txEndID.Text = ""
        '
        'txBegID
        '
        Me.txBegID.Location = New System.Drawing.Point(112, 36)
        Me.txBegID.MaxLength = 8
        Me.txBegID.Name = "txBegID"
        Me.txBegID.Size = New System.Drawing.Size(102, 23)
        Me.txBegID.TabIndex = 153
        Me.txBegID.Text = ""
        '
        'cboEndSupplierID
        '
        Me.cboEndSupplierID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboEndSupplierID.Location = New System.Drawing.Point(364, 36)
        Me.cboEndSupplierID.Name = "cboEndSupplierID"
        Me.cboEndSupplierID.Size = New System.Drawing.Size(20, 23)
        Me.cboEndSupplierID.TabIndex = 158
        Me.cboEndSupplierID.TabStop = False
        '
        'cboBegSupplierID
        '
        Me.cboBegSupplierID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cboBegSupplierID.Location = New System.Drawing.Point(212, 36)
        Me.cboBegSupplierID.Name = "cboBegSupplierID"
        Me.cboBegSupplierID.Size = New System.Drawing.Size(20, 23)
        Me.cboBegSupplierID.TabIndex = 157
        Me.cboBegSupplierID.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(232, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 156
        Me.Label2.Text = "～"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 23)
        Me.Label1.TabIndex = 155
        Me.Label1.Text = "廠商編號"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmClsSupplier
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(442, 155)
        Me.Name = "frmClsSupplier"
        Me.Text = "廠商資料清檔"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
