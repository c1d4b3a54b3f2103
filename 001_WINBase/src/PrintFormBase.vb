' Forwards OK and Cancel to protected events that derived print forms handle; Cancel also closes
' the form. On load it assigns keyboard shortcuts to the two menu items, moves the form to the
' top-left of the screen and lays out the buttons below GroupBox1. Menu clicks reuse the button
' handlers, so both routes raise the same events.
Imports MyXPButton
Imports System.Drawing.Printing
Public Class PrintFormBase

    Public Sub New()
        MyBase.New()

        '這個呼叫是 Windows Form 設計工具所必須的。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定
    End Sub

    ''' <summary>
    ''' Protected events can be handled only by derived classes.
    ''' </summary>
    Protected Event PrintCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Protected Event PrintOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        RaiseEvent PrintOK_Click(sender, e)
    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        RaiseEvent PrintCancel_Click(sender, e)
        ' Close runs after the event is raised, so handlers still see the open form.
        Me.Close()
    End Sub

    Private Sub PrintFormBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupMyItem()
        Me.Location = New Point(0, 0)

        bnOK.Top = GroupBox1.Top + GroupBox1.Height + 8
        bnCancel.Top = GroupBox1.Top + GroupBox1.Height + 8

        ' For example, GroupBox1 at Top 10 with Height 200 puts both buttons at Top 218 and makes
        ' the form 282 high.
        Me.Height = bnOK.Top + 64
    End Sub

    Private Sub SetupMyItem()
        mOK.Shortcut = Shortcut.CtrlY
        mOK.ShowShortcut = True
        mCancel.Shortcut = Shortcut.CtrlZ
        mCancel.ShowShortcut = True
    End Sub

    Private Sub mOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mOK.Click, mCancel.Click
        ' Dispatch uses the item's position in its parent menu: index 0 acts as OK, index 1 as
        ' Cancel, and any other index does nothing.
        Select Case CType(sender, MenuItem).Index

            Case 0
                bnOK_Click(sender, e)
            Case 1
                bnCancel_Click(sender, e)

        End Select

    End Sub

End Class
