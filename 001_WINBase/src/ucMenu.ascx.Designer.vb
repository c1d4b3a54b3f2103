Option Strict Off
Option Explicit On 
Imports MyXPButton.MyXPButton
Imports MyXPButton.emunType
Partial Public Class ucMenu
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents PanelBar As System.Windows.Forms.Panel
    Friend WithEvents bnLookup As MyXPButton.MyXPButton
    Friend WithEvents bnLoad As MyXPButton.MyXPButton
    Friend WithEvents bnFirst As MyXPButton.MyXPButton
    Friend WithEvents bnPrior As MyXPButton.MyXPButton
    Friend WithEvents bnNext As MyXPButton.MyXPButton
    Friend WithEvents bnLast As MyXPButton.MyXPButton
    Friend WithEvents bnAdd As MyXPButton.MyXPButton
    Friend WithEvents bnDelete As MyXPButton.MyXPButton
    Friend WithEvents bnCancel As MyXPButton.MyXPButton
    Friend WithEvents bnUpdate As MyXPButton.MyXPButton
    Friend WithEvents bnPrint As MyXPButton.MyXPButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PanelBar = New System.Windows.Forms.Panel()
        Me.bnLookup = New MyXPButton.MyXPButton()
        Me.bnLoad = New MyXPButton.MyXPButton()
        Me.bnFirst = New MyXPButton.MyXPButton()
        Me.bnPrior = New MyXPButton.MyXPButton()
        Me.bnNext = New MyXPButton.MyXPButton()
        Me.bnLast = New MyXPButton.MyXPButton()
        Me.bnAdd = New MyXPButton.MyXPButton()
        Me.bnDelete = New MyXPButton.MyXPButton()
        Me.bnCancel = New MyXPButton.MyXPButton()
        Me.bnUpdate = New MyXPButton.MyXPButton()
        Me.bnPrint = New MyXPButton.MyXPButton()
        Me.PanelBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBar
        '
        Me.PanelBar.BackColor = System.Drawing.Color.FromArgb(160, 164, 167)
        Me.PanelBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBar.Controls.Add(Me.bnLookup)
        Me.PanelBar.Controls.Add(Me.bnLoad)
        Me.PanelBar.Controls.Add(Me.bnFirst)
        Me.PanelBar.Controls.Add(Me.bnPrior)
        Me.PanelBar.Controls.Add(Me.bnNext)
        Me.PanelBar.Controls.Add(Me.bnLast)
        Me.PanelBar.Controls.Add(Me.bnAdd)
        Me.PanelBar.Controls.Add(Me.bnDelete)
        Me.PanelBar.Controls.Add(Me.bnCancel)
        Me.PanelBar.Controls.Add(Me.bnUpdate)
        Me.PanelBar.Controls.Add(Me.bnPrint)
        Me.PanelBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelBar.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.PanelBar.Location = New System.Drawing.Point(0, 0)
        Me.PanelBar.Name = "PanelBar"
        Me.PanelBar.Size = New System.Drawing.Size(546, 32)
        Me.PanelBar.TabIndex = 1
        '
        'bnLookup
        '
        Me.bnLookup.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLookup.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLookup.BtnStyle = MyXPButton.emunType.XPStyle.HighLite
        Me.bnLookup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnLookup.Location = New System.Drawing.Point(8, 2)
        Me.bnLookup.Name = "bnLookup"
        Me.bnLookup.Size = New System.Drawing.Size(48, 24)
        Me.bnLookup.TabIndex = 0
        Me.bnLookup.Tag = ""
        Me.bnLookup.Text = "搜尋"
        '
        'bnLoad
        '
        Me.bnLoad.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLoad.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLoad.BtnStyle = MyXPButton.emunType.XPStyle.HighLite
        Me.bnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnLoad.Location = New System.Drawing.Point(56, 2)
        Me.bnLoad.Name = "bnLoad"
        Me.bnLoad.Size = New System.Drawing.Size(48, 24)
        Me.bnLoad.TabIndex = 1
        Me.bnLoad.Tag = ""
        Me.bnLoad.Text = "載入"
        '
        'bnFirst
        '
        Me.bnFirst.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnFirst.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnFirst.BtnStyle = MyXPButton.emunType.XPStyle.Bubble
        Me.bnFirst.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnFirst.Location = New System.Drawing.Point(104, 2)
        Me.bnFirst.Name = "bnFirst"
        Me.bnFirst.Size = New System.Drawing.Size(48, 24)
        Me.bnFirst.TabIndex = 2
        Me.bnFirst.Tag = ""
        Me.bnFirst.Text = "首筆"
        '
        'bnPrior
        '
        Me.bnPrior.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnPrior.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnPrior.BtnStyle = MyXPButton.emunType.XPStyle.Bubble
        Me.bnPrior.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnPrior.Location = New System.Drawing.Point(152, 2)
        Me.bnPrior.Name = "bnPrior"
        Me.bnPrior.Size = New System.Drawing.Size(48, 24)
        Me.bnPrior.TabIndex = 3
        Me.bnPrior.Text = "前筆"
        '
        'bnNext
        '
        Me.bnNext.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnNext.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnNext.BtnStyle = MyXPButton.emunType.XPStyle.Bubble
        Me.bnNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnNext.Location = New System.Drawing.Point(200, 2)
        Me.bnNext.Name = "bnNext"
        Me.bnNext.Size = New System.Drawing.Size(48, 24)
        Me.bnNext.TabIndex = 4
        Me.bnNext.Text = "次筆"
        '
        'bnLast
        '
        Me.bnLast.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLast.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLast.BtnStyle = MyXPButton.emunType.XPStyle.Bubble
        Me.bnLast.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnLast.Location = New System.Drawing.Point(248, 2)
        Me.bnLast.Name = "bnLast"
        Me.bnLast.Size = New System.Drawing.Size(48, 24)
        Me.bnLast.TabIndex = 5
        Me.bnLast.Text = "末筆"
        '
        'bnAdd
        '
        Me.bnAdd.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnAdd.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnAdd.BtnStyle = MyXPButton.emunType.XPStyle.Popup
        Me.bnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnAdd.Location = New System.Drawing.Point(296, 2)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(48, 24)
        Me.bnAdd.TabIndex = 6
        Me.bnAdd.Text = "新增"
        '
        'bnDelete
        '
        Me.bnDelete.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnDelete.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnDelete.BtnStyle = MyXPButton.emunType.XPStyle.Popup
        Me.bnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnDelete.Location = New System.Drawing.Point(344, 2)
        Me.bnDelete.Name = "bnDelete"
        Me.bnDelete.Size = New System.Drawing.Size(48, 24)
        Me.bnDelete.TabIndex = 7
        Me.bnDelete.Text = "刪除"
        '
        'bnCancel
        '
        Me.bnCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnCancel.BtnStyle = MyXPButton.emunType.XPStyle.Popup
        Me.bnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnCancel.Location = New System.Drawing.Point(392, 2)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(48, 24)
        Me.bnCancel.TabIndex = 8
        Me.bnCancel.Text = "取消"
        '
        'bnUpdate
        '
        Me.bnUpdate.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnUpdate.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnUpdate.BtnStyle = MyXPButton.emunType.XPStyle.Popup
        Me.bnUpdate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnUpdate.Location = New System.Drawing.Point(440, 2)
        Me.bnUpdate.Name = "bnUpdate"
        Me.bnUpdate.Size = New System.Drawing.Size(48, 24)
        Me.bnUpdate.TabIndex = 9
        Me.bnUpdate.Text = "儲存"
        '
        'bnPrint
        '
        Me.bnPrint.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnPrint.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnPrint.BtnStyle = MyXPButton.emunType.XPStyle.Popup
        Me.bnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bnPrint.Location = New System.Drawing.Point(488, 2)
        Me.bnPrint.Name = "bnPrint"
        Me.bnPrint.Size = New System.Drawing.Size(48, 24)
        Me.bnPrint.TabIndex = 10
        Me.bnPrint.Text = "列印"
        '
        'ucMenu
        '
        Me.Controls.Add(Me.PanelBar)
        Me.Font = New System.Drawing.Font("新細明體", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Name = "ucMenu"
        Me.Size = New System.Drawing.Size(546, 32)
        Me.PanelBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
