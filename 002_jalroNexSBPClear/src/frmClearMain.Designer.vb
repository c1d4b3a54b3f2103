<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClearMain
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents bnSalesMan As MyXPButton.MyXPButton
    Protected Friend WithEvents bnAccountReceivable As MyXPButton.MyXPButton
    Protected Friend WithEvents bnDelivery As MyXPButton.MyXPButton
    Protected Friend WithEvents bnAccountPayable As MyXPButton.MyXPButton
    Protected Friend WithEvents bnPurchase As MyXPButton.MyXPButton
    Protected Friend WithEvents bnProduct As MyXPButton.MyXPButton
    Protected Friend WithEvents bnSupplier As MyXPButton.MyXPButton
    Protected Friend WithEvents bnCustomer As MyXPButton.MyXPButton
    Protected Friend WithEvents bnQuotation As MyXPButton.MyXPButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmClearMain))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.bnQuotation = New MyXPButton.MyXPButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.bnAccountReceivable = New MyXPButton.MyXPButton
        Me.bnDelivery = New MyXPButton.MyXPButton
        Me.bnAccountPayable = New MyXPButton.MyXPButton
        Me.bnPurchase = New MyXPButton.MyXPButton
        Me.bnProduct = New MyXPButton.MyXPButton
        Me.bnSupplier = New MyXPButton.MyXPButton
        Me.bnCustomer = New MyXPButton.MyXPButton
        Me.bnSalesMan = New MyXPButton.MyXPButton
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Panel1.Controls.Add(Me.bnQuotation)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.bnAccountReceivable)
        Me.Panel1.Controls.Add(Me.bnDelivery)
        Me.Panel1.Controls.Add(Me.bnAccountPayable)
        Me.Panel1.Controls.Add(Me.bnPurchase)
        Me.Panel1.Controls.Add(Me.bnProduct)
        Me.Panel1.Controls.Add(Me.bnSupplier)
        Me.Panel1.Controls.Add(Me.bnCustomer)
        Me.Panel1.Controls.Add(Me.bnSalesMan)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(152, 415)
        Me.Panel1.TabIndex = 1
        '
        'bnQuotation
        '
        Me.bnQuotation.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnQuotation.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnQuotation.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnQuotation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnQuotation.Location = New System.Drawing.Point(16, 224)
        Me.bnQuotation.Name = "bnQuotation"
        Me.bnQuotation.Size = New System.Drawing.Size(120, 32)
        Me.bnQuotation.TabIndex = 20
        Me.bnQuotation.Text = "報價單資料"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gray
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(152, 48)
        Me.Panel2.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "清檔項目"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bnAccountReceivable
        '
        Me.bnAccountReceivable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnAccountReceivable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnAccountReceivable.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnAccountReceivable.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnAccountReceivable.Location = New System.Drawing.Point(16, 144)
        Me.bnAccountReceivable.Name = "bnAccountReceivable"
        Me.bnAccountReceivable.Size = New System.Drawing.Size(120, 32)
        Me.bnAccountReceivable.TabIndex = 18
        Me.bnAccountReceivable.Text = "收款沖帳資料"
        '
        'bnDelivery
        '
        Me.bnDelivery.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnDelivery.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnDelivery.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnDelivery.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnDelivery.Location = New System.Drawing.Point(16, 176)
        Me.bnDelivery.Name = "bnDelivery"
        Me.bnDelivery.Size = New System.Drawing.Size(120, 32)
        Me.bnDelivery.TabIndex = 17
        Me.bnDelivery.Text = "銷貨單資料"
        '
        'bnAccountPayable
        '
        Me.bnAccountPayable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnAccountPayable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnAccountPayable.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnAccountPayable.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnAccountPayable.Location = New System.Drawing.Point(16, 64)
        Me.bnAccountPayable.Name = "bnAccountPayable"
        Me.bnAccountPayable.Size = New System.Drawing.Size(120, 32)
        Me.bnAccountPayable.TabIndex = 16
        Me.bnAccountPayable.Text = "付款沖帳資料"
        '
        'bnPurchase
        '
        Me.bnPurchase.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnPurchase.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnPurchase.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnPurchase.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnPurchase.Location = New System.Drawing.Point(16, 96)
        Me.bnPurchase.Name = "bnPurchase"
        Me.bnPurchase.Size = New System.Drawing.Size(120, 32)
        Me.bnPurchase.TabIndex = 15
        Me.bnPurchase.Text = "進貨單資料"
        '
        'bnProduct
        '
        Me.bnProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnProduct.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnProduct.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnProduct.Location = New System.Drawing.Point(16, 368)
        Me.bnProduct.Name = "bnProduct"
        Me.bnProduct.Size = New System.Drawing.Size(120, 32)
        Me.bnProduct.TabIndex = 14
        Me.bnProduct.Text = "品名資料"
        '
        'bnSupplier
        '
        Me.bnSupplier.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnSupplier.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnSupplier.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnSupplier.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnSupplier.Location = New System.Drawing.Point(16, 336)
        Me.bnSupplier.Name = "bnSupplier"
        Me.bnSupplier.Size = New System.Drawing.Size(120, 32)
        Me.bnSupplier.TabIndex = 13
        Me.bnSupplier.Text = "廠商資料"
        '
        'bnCustomer
        '
        Me.bnCustomer.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnCustomer.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnCustomer.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnCustomer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnCustomer.Location = New System.Drawing.Point(16, 304)
        Me.bnCustomer.Name = "bnCustomer"
        Me.bnCustomer.Size = New System.Drawing.Size(120, 32)
        Me.bnCustomer.TabIndex = 12
        Me.bnCustomer.Text = "客戶資料"
        '
        'bnSalesMan
        '
        Me.bnSalesMan.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnSalesMan.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnSalesMan.BtnStyle = MyXPButton.emunType.XPStyle.UnKnow
        Me.bnSalesMan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnSalesMan.Location = New System.Drawing.Point(16, 272)
        Me.bnSalesMan.Name = "bnSalesMan"
        Me.bnSalesMan.Size = New System.Drawing.Size(120, 32)
        Me.bnSalesMan.TabIndex = 11
        Me.bnSalesMan.Text = "業務員資料"
        '
        'frmClearMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.BackColor = System.Drawing.Color.Gray
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(642, 415)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frmClearMain"
        Me.Text = "清檔作業"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
