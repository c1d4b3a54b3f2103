Partial Public Class SingleFormBase
    Inherits WINBase.FormBase

    Friend WithEvents StatusBarPanelPosition As System.Windows.Forms.StatusBarPanel
    Private WithEvents bnLoad As MyXPButton.MyXPButton
    Friend WithEvents PanelBar As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents bnLookup As MyXPButton.MyXPButton
    Private WithEvents bnPrint As MyXPButton.MyXPButton
    Friend WithEvents StatusBarPanelStatus As System.Windows.Forms.StatusBarPanel
    Private WithEvents bnPrior As MyXPButton.MyXPButton
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents bnCancel As MyXPButton.MyXPButton
    Private WithEvents bnFirst As MyXPButton.MyXPButton
    Friend WithEvents bnEdit As MyXPButton.MyXPButton
    Private WithEvents bnDelete As MyXPButton.MyXPButton
    Friend WithEvents mAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mDelete As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanelTotalRow As System.Windows.Forms.StatusBarPanel
    Private WithEvents bnUpdate As MyXPButton.MyXPButton
    Friend WithEvents mUpdate As System.Windows.Forms.MenuItem
    Private WithEvents bnAdd As MyXPButton.MyXPButton
    Private WithEvents bnLast As MyXPButton.MyXPButton
    Private WithEvents bnNext As MyXPButton.MyXPButton
    Friend WithEvents mCancel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mPrint As System.Windows.Forms.MenuItem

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

    '注意: 以下的程序為 Windows Form 設計工具所需要的
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelBar = New System.Windows.Forms.Panel()
        Me.bnLookup = New MyXPButton.MyXPButton()
        Me.bnLoad = New MyXPButton.MyXPButton()
        Me.bnFirst = New MyXPButton.MyXPButton()
        Me.bnPrior = New MyXPButton.MyXPButton()
        Me.bnNext = New MyXPButton.MyXPButton()
        Me.bnLast = New MyXPButton.MyXPButton()
        Me.bnAdd = New MyXPButton.MyXPButton()
        Me.bnEdit = New MyXPButton.MyXPButton()
        Me.bnDelete = New MyXPButton.MyXPButton()
        Me.bnCancel = New MyXPButton.MyXPButton()
        Me.bnUpdate = New MyXPButton.MyXPButton()
        Me.bnPrint = New MyXPButton.MyXPButton()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanelStatus = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanelPosition = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanelTotalRow = New System.Windows.Forms.StatusBarPanel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mAdd = New System.Windows.Forms.MenuItem()
        Me.mEdit = New System.Windows.Forms.MenuItem()
        Me.mDelete = New System.Windows.Forms.MenuItem()
        Me.mCancel = New System.Windows.Forms.MenuItem()
        Me.mUpdate = New System.Windows.Forms.MenuItem()
        Me.mPrint = New System.Windows.Forms.MenuItem()
        Me.PanelBar.SuspendLayout()
        CType(Me.StatusBarPanelStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanelPosition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanelTotalRow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelBar
        '
        Me.PanelBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.PanelBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBar.CausesValidation = False
        Me.PanelBar.Controls.Add(Me.bnLookup)
        Me.PanelBar.Controls.Add(Me.bnLoad)
        Me.PanelBar.Controls.Add(Me.bnFirst)
        Me.PanelBar.Controls.Add(Me.bnPrior)
        Me.PanelBar.Controls.Add(Me.bnNext)
        Me.PanelBar.Controls.Add(Me.bnLast)
        Me.PanelBar.Controls.Add(Me.bnAdd)
        Me.PanelBar.Controls.Add(Me.bnEdit)
        Me.PanelBar.Controls.Add(Me.bnDelete)
        Me.PanelBar.Controls.Add(Me.bnCancel)
        Me.PanelBar.Controls.Add(Me.bnUpdate)
        Me.PanelBar.Controls.Add(Me.bnPrint)
        Me.PanelBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelBar.Location = New System.Drawing.Point(0, 0)
        Me.PanelBar.Name = "PanelBar"
        Me.PanelBar.Size = New System.Drawing.Size(610, 32)
        Me.PanelBar.TabIndex = 12
        '
        'bnLookup
        '
        Me.bnLookup.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLookup.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLookup.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueOrange
        Me.bnLookup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnLookup.Location = New System.Drawing.Point(8, 2)
        Me.bnLookup.Name = "bnLookup"
        Me.bnLookup.Size = New System.Drawing.Size(48, 24)
        Me.bnLookup.TabIndex = 0
        Me.bnLookup.TabStop = False
        Me.bnLookup.Tag = ""
        Me.bnLookup.Text = "搜尋"
        Me.ToolTip1.SetToolTip(Me.bnLookup, "輸入搜尋資料的條件")
        '
        'bnLoad
        '
        Me.bnLoad.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLoad.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLoad.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueOrange
        Me.bnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnLoad.Location = New System.Drawing.Point(56, 2)
        Me.bnLoad.Name = "bnLoad"
        Me.bnLoad.Size = New System.Drawing.Size(48, 24)
        Me.bnLoad.TabIndex = 1
        Me.bnLoad.TabStop = False
        Me.bnLoad.Tag = ""
        Me.bnLoad.Text = "載入"
        Me.ToolTip1.SetToolTip(Me.bnLoad, "重新讀取資")
        '
        'bnFirst
        '
        Me.bnFirst.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnFirst.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnFirst.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueLemon
        Me.bnFirst.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnFirst.Font = New System.Drawing.Font("Webdings", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.bnFirst.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.bnFirst.Location = New System.Drawing.Point(112, 2)
        Me.bnFirst.Name = "bnFirst"
        Me.bnFirst.Size = New System.Drawing.Size(32, 24)
        Me.bnFirst.TabIndex = 2
        Me.bnFirst.TabStop = False
        Me.bnFirst.Tag = ""
        Me.bnFirst.Text = "9"
        Me.bnFirst.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.bnFirst, "移至第一筆資料")
        '
        'bnPrior
        '
        Me.bnPrior.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnPrior.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnPrior.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueLemon
        Me.bnPrior.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnPrior.Font = New System.Drawing.Font("Webdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.bnPrior.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.bnPrior.Location = New System.Drawing.Point(144, 2)
        Me.bnPrior.Name = "bnPrior"
        Me.bnPrior.Size = New System.Drawing.Size(32, 24)
        Me.bnPrior.TabIndex = 3
        Me.bnPrior.TabStop = False
        Me.bnPrior.Text = "3"
        Me.bnPrior.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.bnPrior, "移至前一筆資料")
        '
        'bnNext
        '
        Me.bnNext.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnNext.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnNext.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueLemon
        Me.bnNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnNext.Font = New System.Drawing.Font("Webdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.bnNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.bnNext.Location = New System.Drawing.Point(176, 2)
        Me.bnNext.Name = "bnNext"
        Me.bnNext.Size = New System.Drawing.Size(32, 24)
        Me.bnNext.TabIndex = 4
        Me.bnNext.TabStop = False
        Me.bnNext.Text = "4"
        Me.bnNext.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.bnNext, "移至下一筆資料")
        '
        'bnLast
        '
        Me.bnLast.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLast.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLast.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueLemon
        Me.bnLast.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnLast.Font = New System.Drawing.Font("Webdings", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.bnLast.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.bnLast.Location = New System.Drawing.Point(208, 2)
        Me.bnLast.Name = "bnLast"
        Me.bnLast.Size = New System.Drawing.Size(32, 24)
        Me.bnLast.TabIndex = 5
        Me.bnLast.TabStop = False
        Me.bnLast.Text = ":"
        Me.bnLast.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.bnLast, "移至最末一筆資料")
        '
        'bnAdd
        '
        Me.bnAdd.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnAdd.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnAdd.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueBlue
        Me.bnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnAdd.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.bnAdd.Location = New System.Drawing.Point(248, 2)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(56, 24)
        Me.bnAdd.TabIndex = 6
        Me.bnAdd.TabStop = False
        Me.bnAdd.Text = "新增(&A)"
        Me.ToolTip1.SetToolTip(Me.bnAdd, "新增資料(Ctrl+A)")
        '
        'bnEdit
        '
        Me.bnEdit.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnEdit.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnEdit.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueBlue
        Me.bnEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnEdit.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.bnEdit.Location = New System.Drawing.Point(304, 2)
        Me.bnEdit.Name = "bnEdit"
        Me.bnEdit.Size = New System.Drawing.Size(56, 24)
        Me.bnEdit.TabIndex = 8
        Me.bnEdit.TabStop = False
        Me.bnEdit.Text = "修改(&E)"
        Me.ToolTip1.SetToolTip(Me.bnEdit, "修改此筆資料(Ctrl+E)")
        '
        'bnDelete
        '
        Me.bnDelete.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnDelete.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnDelete.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueBlue
        Me.bnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnDelete.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.bnDelete.Location = New System.Drawing.Point(360, 2)
        Me.bnDelete.Name = "bnDelete"
        Me.bnDelete.Size = New System.Drawing.Size(56, 24)
        Me.bnDelete.TabIndex = 7
        Me.bnDelete.TabStop = False
        Me.bnDelete.Text = "刪除(&D)"
        Me.ToolTip1.SetToolTip(Me.bnDelete, "刪除此筆資料(Ctrl+D)")
        '
        'bnCancel
        '
        Me.bnCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnCancel.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueBlue
        Me.bnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnCancel.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.bnCancel.Location = New System.Drawing.Point(416, 2)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(56, 24)
        Me.bnCancel.TabIndex = 9
        Me.bnCancel.TabStop = False
        Me.bnCancel.Text = "取消(&Z)"
        Me.ToolTip1.SetToolTip(Me.bnCancel, "取消目前輸入的資料(Ctrl+Z)")
        '
        'bnUpdate
        '
        Me.bnUpdate.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnUpdate.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnUpdate.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueBlue
        Me.bnUpdate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnUpdate.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.bnUpdate.Location = New System.Drawing.Point(472, 2)
        Me.bnUpdate.Name = "bnUpdate"
        Me.bnUpdate.Size = New System.Drawing.Size(56, 24)
        Me.bnUpdate.TabIndex = 10
        Me.bnUpdate.TabStop = False
        Me.bnUpdate.Text = "儲存(&S)"
        Me.ToolTip1.SetToolTip(Me.bnUpdate, "儲存目前輸入的資料(Ctrl+S)")
        '
        'bnPrint
        '
        Me.bnPrint.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnPrint.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnPrint.BtnStyle = MyXPButton.emunType.XPStyle.OpaqueBlue
        Me.bnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnPrint.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.bnPrint.Location = New System.Drawing.Point(536, 2)
        Me.bnPrint.Name = "bnPrint"
        Me.bnPrint.Size = New System.Drawing.Size(56, 24)
        Me.bnPrint.TabIndex = 11
        Me.bnPrint.TabStop = False
        Me.bnPrint.Text = "列印(&P)"
        Me.ToolTip1.SetToolTip(Me.bnPrint, "列印報表(Ctrl+P)")
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 321)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanelStatus, Me.StatusBarPanel2, Me.StatusBarPanelPosition, Me.StatusBarPanel4, Me.StatusBarPanelTotalRow})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(610, 22)
        Me.StatusBar1.TabIndex = 13
        Me.StatusBar1.Text = "Ready"
        '
        'StatusBarPanelStatus
        '
        Me.StatusBarPanelStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanelStatus.Text = "Ready"
        Me.StatusBarPanelStatus.Width = 394
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel2.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.StatusBarPanel2.Text = "目前位置:"
        Me.StatusBarPanel2.Width = 60
        '
        'StatusBarPanelPosition
        '
        Me.StatusBarPanelPosition.Width = 40
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel4.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.StatusBarPanel4.Text = "資料筆數:"
        Me.StatusBarPanel4.Width = 60
        '
        'StatusBarPanelTotalRow
        '
        Me.StatusBarPanelTotalRow.Width = 40
        '
        'Timer1
        '
        Me.Timer1.Interval = 3000
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mAdd, Me.mEdit, Me.mDelete, Me.mCancel, Me.mUpdate, Me.mPrint})
        Me.MenuItem1.Text = ""
        Me.MenuItem1.Visible = False
        '
        'mAdd
        '
        Me.mAdd.Index = 0
        Me.mAdd.Text = "新增"
        '
        'mEdit
        '
        Me.mEdit.Index = 1
        Me.mEdit.Text = "修改"
        '
        'mDelete
        '
        Me.mDelete.Index = 2
        Me.mDelete.Text = "刪除"
        '
        'mCancel
        '
        Me.mCancel.Index = 3
        Me.mCancel.Text = "取消"
        '
        'mUpdate
        '
        Me.mUpdate.Index = 4
        Me.mUpdate.Text = "儲存"
        '
        'mPrint
        '
        Me.mPrint.Index = 5
        Me.mPrint.Text = "列印"
        '
        'SingleFormBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(610, 343)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.PanelBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "SingleFormBase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SingleFormBase"
        Me.PanelBar.ResumeLayout(False)
        CType(Me.StatusBarPanelStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanelPosition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanelTotalRow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
