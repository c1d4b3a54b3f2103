' Provides a horizontal toolbar of buttons held in PanelBar, with an enabled state that follows
' the current form action mode. Callers hide unwanted buttons with HideMenuItem, then call
' InitMenu, which packs the visible buttons left to right and applies the button states for the
' starting mode. Clicking Lookup moves the mode to Brows and reapplies those states.
Option Strict Off

Partial Public Class ucMenu

    ''' <summary>
    ''' Read only by SetMenuState. It starts at None and is changed only by the Lookup click, to
    ''' Brows.
    ''' </summary>
    Private actionMode As FormActionMode = FormActionMode.None

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " My Method "

    ''' <summary>
    ''' The enum's numeric value indexes PanelBar.Controls by position. Call this before InitMenu,
    ''' because only the buttons visible at that point get laid out.
    ''' </summary>
    Public Sub HideMenuItem(ByVal type As ButtonType)
        PanelBar.Controls(type).Visible = False
    End Sub

    Public Sub InitMenu()
        Dim cnt As Integer = 0

        For i As Integer = 0 To PanelBar.Controls.Count - 1
            ' Option Strict Off allows the implicit conversion to Button. A child control that is
            ' not a Button throws an InvalidCastException here.
            Dim ctl As System.Windows.Forms.Button = PanelBar.Controls(i)
            If ctl.Visible Then
                ' Hidden buttons leave no gap. For example, the third visible button (cnt = 2)
                ' gets Left = 2 * 48 + 8 = 104.
                ctl.Left = (cnt * 48) + 8
                ctl.Tag = CType(ctl.TabIndex, ButtonType)
                cnt = cnt + 1
            End If
        Next
        SetMenuState()
    End Sub

    Private Sub SetMenuState()
        Select Case actionMode
            Case FormActionMode.None
                bnLookup.Enabled = True
                bnLoad.Enabled = True
                bnFirst.Enabled = False
                bnPrior.Enabled = False
                bnNext.Enabled = False
                bnLast.Enabled = False
                bnAdd.Enabled = False
                bnDelete.Enabled = False
                bnCancel.Enabled = False
                bnUpdate.Enabled = False
                bnPrint.Enabled = False
            ' Buttons not listed here keep whatever state they had before, and Adding and Editing
            ' change nothing.
            Case FormActionMode.Brows
                bnLookup.Enabled = True
                bnLoad.Enabled = True
                bnAdd.Enabled = True
                bnUpdate.Enabled = False
                bnPrint.Enabled = False
            Case FormActionMode.Adding
            Case FormActionMode.Editing
        End Select
    End Sub

#End Region

#Region " Event Handle "

    Private Sub bnLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnLookup.Click
        actionMode = FormActionMode.Brows
        SetMenuState()
    End Sub

    Private Sub bnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnLoad.Click

    End Sub

    Private Sub bnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFirst.Click

    End Sub

    Private Sub bnPrior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnPrior.Click

    End Sub

    Private Sub bnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnNext.Click

    End Sub

    Private Sub bnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnLast.Click

    End Sub

    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click

    End Sub

    Private Sub bnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnDelete.Click

    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click

    End Sub

    Private Sub bnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnUpdate.Click

    End Sub

    Private Sub bnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnPrint.Click

    End Sub


#End Region

End Class
