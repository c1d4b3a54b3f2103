Partial Class ucToolbar
    Inherits System.Windows.Forms.UserControl

    Protected WithEvents bnFirst As MyXPButton.MyXPButton

    Protected WithEvents bnPrior As MyXPButton.MyXPButton

    Protected WithEvents bnDelete As MyXPButton.MyXPButton

    Protected WithEvents bnUpdate As MyXPButton.MyXPButton

    Protected WithEvents bnAdd As MyXPButton.MyXPButton

    Protected WithEvents bnLast As MyXPButton.MyXPButton

    Protected WithEvents bnNext As MyXPButton.MyXPButton

    Protected WithEvents bnLoad As MyXPButton.MyXPButton

    Protected WithEvents bnCancel As MyXPButton.MyXPButton

    Protected WithEvents MyXPButton1 As MyXPButton.MyXPButton

    'UserControl 覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub 'Dispose

    'Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bnFirst = New MyXPButton.MyXPButton
        Me.bnPrior = New MyXPButton.MyXPButton
        Me.bnDelete = New MyXPButton.MyXPButton
        Me.bnUpdate = New MyXPButton.MyXPButton
        Me.bnAdd = New MyXPButton.MyXPButton
        Me.bnLast = New MyXPButton.MyXPButton
        Me.bnNext = New MyXPButton.MyXPButton
        Me.bnLoad = New MyXPButton.MyXPButton
        Me.bnCancel = New MyXPButton.MyXPButton
        Me.MyXPButton1 = New MyXPButton.MyXPButton
        Me.SuspendLayout()
        '
        'bnFirst
        '
        Me.bnFirst.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnFirst.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnFirst.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnFirst.Location = New System.Drawing.Point(96, 0)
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
        Me.bnPrior.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnPrior.Location = New System.Drawing.Point(144, 0)
        Me.bnPrior.Name = "bnPrior"
        Me.bnPrior.Size = New System.Drawing.Size(48, 24)
        Me.bnPrior.TabIndex = 10
        Me.bnPrior.Text = "前筆"
        '
        'bnDelete
        '
        Me.bnDelete.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnDelete.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnDelete.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnDelete.Location = New System.Drawing.Point(384, 0)
        Me.bnDelete.Name = "bnDelete"
        Me.bnDelete.Size = New System.Drawing.Size(48, 24)
        Me.bnDelete.TabIndex = 15
        Me.bnDelete.Text = "刪除"
        '
        'bnUpdate
        '
        Me.bnUpdate.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnUpdate.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnUpdate.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnUpdate.Location = New System.Drawing.Point(432, 0)
        Me.bnUpdate.Name = "bnUpdate"
        Me.bnUpdate.Size = New System.Drawing.Size(48, 24)
        Me.bnUpdate.TabIndex = 16
        Me.bnUpdate.Text = "更新"
        '
        'bnAdd
        '
        Me.bnAdd.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnAdd.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnAdd.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnAdd.Location = New System.Drawing.Point(288, 0)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(48, 24)
        Me.bnAdd.TabIndex = 13
        Me.bnAdd.Text = "新增"
        '
        'bnLast
        '
        Me.bnLast.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLast.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLast.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnLast.Location = New System.Drawing.Point(240, 0)
        Me.bnLast.Name = "bnLast"
        Me.bnLast.Size = New System.Drawing.Size(48, 24)
        Me.bnLast.TabIndex = 12
        Me.bnLast.Text = "末筆"
        '
        'bnNext
        '
        Me.bnNext.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnNext.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnNext.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnNext.Location = New System.Drawing.Point(192, 0)
        Me.bnNext.Name = "bnNext"
        Me.bnNext.Size = New System.Drawing.Size(48, 24)
        Me.bnNext.TabIndex = 11
        Me.bnNext.Text = "次筆"
        '
        'bnLoad
        '
        Me.bnLoad.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnLoad.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnLoad.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnLoad.Location = New System.Drawing.Point(48, 0)
        Me.bnLoad.Name = "bnLoad"
        Me.bnLoad.Size = New System.Drawing.Size(48, 24)
        Me.bnLoad.TabIndex = 17
        Me.bnLoad.Tag = ""
        Me.bnLoad.Text = "載入"
        '
        'bnCancel
        '
        Me.bnCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.bnCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.bnCancel.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.bnCancel.Location = New System.Drawing.Point(336, 0)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(48, 24)
        Me.bnCancel.TabIndex = 14
        Me.bnCancel.Text = "取消"
        '
        'MyXPButton1
        '
        Me.MyXPButton1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.MyXPButton1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.MyXPButton1.BtnStyle = MyXPButton.emunType.XPStyle.Office
        Me.MyXPButton1.Location = New System.Drawing.Point(0, 0)
        Me.MyXPButton1.Name = "MyXPButton1"
        Me.MyXPButton1.Size = New System.Drawing.Size(48, 24)
        Me.MyXPButton1.TabIndex = 18
        Me.MyXPButton1.Tag = ""
        Me.MyXPButton1.Text = "搜尋"
        '
        'ucToolbar
        '
        Me.Controls.Add(Me.MyXPButton1)
        Me.Controls.Add(Me.bnPrior)
        Me.Controls.Add(Me.bnDelete)
        Me.Controls.Add(Me.bnUpdate)
        Me.Controls.Add(Me.bnAdd)
        Me.Controls.Add(Me.bnLast)
        Me.Controls.Add(Me.bnNext)
        Me.Controls.Add(Me.bnLoad)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnFirst)
        Me.Name = "ucToolbar"
        Me.Size = New System.Drawing.Size(528, 32)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

End Class 'ucToolbar
