Partial Class frmClsSalesMan
#Region "Windows Form 設計工具產生的程式碼 "
	Inherits WINBase.QueryFormBase
	
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form 覆寫 Dispose 以清除元件清單。
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Windows Form 設計工具所需的 
	Private components As System.ComponentModel.IContainer
	
#End Region 
#Region "Windows Form 設計工具程式碼 "
	Friend WithEvents txEndID As System.Windows.Forms.TextBox
	Friend WithEvents txBegID As System.Windows.Forms.TextBox
	Friend WithEvents cboEndSalesManID As System.Windows.Forms.ComboBox
	Friend WithEvents cboBegSalesManID As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	'注意: 以下為 Windows Form 設計工具所需的程序
	'可以使用 Windows Form 設計工具進行修改。
	'請不要使用程式碼編輯器進行修改。
	Friend WithEvents lbSalesManID As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.txEndID = New System.Windows.Forms.TextBox
		Me.txBegID = New System.Windows.Forms.TextBox
		Me.cboEndSalesManID = New System.Windows.Forms.ComboBox
		Me.cboBegSalesManID = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.lbSalesManID = New System.Windows.Forms.Label
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'bnCancel
		'
		Me.bnCancel.Location = New System.Drawing.Point(344, 120)
		Me.bnCancel.Name = "bnCancel"
		'bnOK
		'
		Me.bnOK.Location = New System.Drawing.Point(256, 120)
		Me.bnOK.Name = "bnOK"
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txEndID)
		Me.GroupBox1.Controls.Add(Me.txBegID)
		Me.GroupBox1.Controls.Add(Me.cboEndSalesManID)
		Me.GroupBox1.Controls.Add(Me.cboBegSalesManID)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.lbSalesManID)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(408, 96)
		Me.GroupBox1.Text = "設定清除條件"
		'txEndID
		'
		Me.txEndID.Location = New System.Drawing.Point(256, 40)
		Me.txEndID.MaxLength = 10
		Me.txEndID.Name = "txEndID"
		Me.txEndID.Size = New System.Drawing.Size(96, 23)
		Me.txEndID.TabIndex = 129
		Me.txEndID.Text = ""
		'txBegID
		'
		Me.txBegID.Location = New System.Drawing.Point(104, 40)
		Me.txBegID.MaxLength = 10
		Me.txBegID.Name = "txBegID"
		Me.txBegID.Size = New System.Drawing.Size(102, 23)
		Me.txBegID.TabIndex = 128
		Me.txBegID.Text = ""
		'cboEndSalesManID
		'
		Me.cboEndSalesManID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
		Me.cboEndSalesManID.Location = New System.Drawing.Point(352, 40)
		Me.cboEndSalesManID.Name = "cboEndSalesManID"
		Me.cboEndSalesManID.Size = New System.Drawing.Size(20, 23)
		Me.cboEndSalesManID.TabIndex = 133
		Me.cboEndSalesManID.TabStop = False
		'cboBegSalesManID
		'
		Me.cboBegSalesManID.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
		Me.cboBegSalesManID.Location = New System.Drawing.Point(204, 40)
		Me.cboBegSalesManID.Name = "cboBegSalesManID"
		Me.cboBegSalesManID.Size = New System.Drawing.Size(20, 23)
		Me.cboBegSalesManID.TabIndex = 132
		Me.cboBegSalesManID.TabStop = False
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(224, 40)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(32, 24)
		Me.Label2.TabIndex = 130
		Me.Label2.Text = "～"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'lbSalesManID
		'
		Me.lbSalesManID.Location = New System.Drawing.Point(24, 40)
		Me.lbSalesManID.Name = "lbSalesManID"
		Me.lbSalesManID.Size = New System.Drawing.Size(80, 24)
		Me.lbSalesManID.TabIndex = 131
		Me.lbSalesManID.Text = "業務員編號"
		Me.lbSalesManID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'frmClsSalesMan
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.ClientSize = New System.Drawing.Size(442, 155)
		Me.Name = "frmClsSalesMan"
		Me.Text = "業務員資料清檔"
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region

End Class
