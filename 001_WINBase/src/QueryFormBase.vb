' Runs a query dialog whose buttons raise protected events and whose menu items set DialogResult
' directly. On a form shown with ShowDialog, setting DialogResult closes it. The events raised by
' the buttons do not close the form. On load it adds keyboard shortcuts and places the buttons
' below GroupBox1, without moving the form.
Imports System.Drawing.Printing
Imports MyXPButton
Public Class QueryFormBase

    Public Sub New()
        MyBase.New()

        '這個呼叫是 Windows Form 設計工具所必須的。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定
    End Sub

    Private Sub mOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mOK.Click, mCancel.Click
        ' The menu item's index picks the result: 0 gives OK and 1 gives Cancel. These items raise
        ' neither query event.
        Select Case CType(sender, MenuItem).Index
            Case 0
                DialogResult = System.Windows.Forms.DialogResult.OK
            Case 1
                DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Select
    End Sub


    Private Sub QueryFormBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupMyItem()

        bnOK.Top = GroupBox1.Top + GroupBox1.Height + 8
        bnCancel.Top = GroupBox1.Top + GroupBox1.Height + 8

        ' The form ends 64 pixels below the top of the buttons. If GroupBox1 is 200 high at Top
        ' 10, the buttons sit at 218 and the form is 282 high.
        Me.Height = bnOK.Top + 64

    End Sub


    Private Sub SetupMyItem()
        mOK.Shortcut = Shortcut.CtrlY
        mOK.ShowShortcut = True
        mCancel.Shortcut = Shortcut.CtrlZ
        mCancel.ShowShortcut = True
    End Sub

    Protected Event QueryCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Protected Event QueryOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        RaiseEvent QueryOK_Click(sender, e)
    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        RaiseEvent QueryCancel_Click(sender, e)
    End Sub

End Class
