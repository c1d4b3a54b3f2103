' Gives forms keyboard navigation, a date check on text boxes and two effects on an MDI parent
' window. On Load, InitControl walks the control tree and attaches shared KeyDown and Validating
' handlers to the form and its descendants. Controls added after Load are not wired. When used as
' an MDI child, the form updates a language label on the parent's top panel whenever the input
' language changes. When the last child is closing, it shows the parent's background picture.
Option Strict Off
Option Explicit On 
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class FormBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Sub InitControl()
        SetControlKeyDown(Me)
    End Sub

    Private Sub FormBase_InputLanguageChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.InputLanguageChangedEventArgs) Handles MyBase.InputLanguageChanged
        ' Forms with no MDI parent skip the label update entirely.
        If Me.MdiParent Is Nothing Then Exit Sub
        Dim strLang As String = InputLanguage.CurrentInputLanguage.LayoutName
        ' Keeps only the text after the last hyphen, so a layout name "A - B" becomes " B",
        ' including the leading space. A name with no hyphen gives LastIndexOf -1, which removes
        ' nothing and keeps the whole name.
        strLang = strLang.Remove(0, strLang.LastIndexOf("-") + 1)

        Dim mdiChild, panelTopChild As Control
        ' Only the parent's direct children are searched for a panel named "PanelTop", and then
        ' only that panel's direct children for the label. A control nested deeper, or with a
        ' different name, is never updated.
        For Each mdiChild In Me.MdiParent.Controls
            If TypeOf mdiChild Is Panel AndAlso CType(mdiChild, Panel).Name = "PanelTop" Then
                Dim panelTop As Panel = CType(mdiChild, Panel)
                For Each panelTopChild In panelTop.Controls
                    If TypeOf panelTopChild Is Label AndAlso CType(panelTopChild, Label).Name = "lbLanguage" Then
                        CType(panelTopChild, Label).Text = "輸入法：" & strLang
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recursive: each control visited gets its handlers before its own children are visited.
    ''' </summary>
    Private Sub SetControlKeyDown(ByRef sender As Control)
        AddControlEventHandler(sender)
        Dim ctl As Control
        Dim strControlType As String
        For Each ctl In sender.Controls
            strControlType = ctl.GetType.Name
            ' ComboBox and DateTimePicker are matched by exact runtime type name, so they and
            ' their children get no handlers and keep their own arrow-key behaviour. A subclass
            ' with another type name is still wired.
            If strControlType <> "ComboBox" AndAlso strControlType <> "DateTimePicker" Then SetControlKeyDown(ctl)
        Next
    End Sub

    Private Sub AddControlEventHandler(ByRef sender As Control)
        AddHandler sender.KeyDown, New KeyEventHandler(AddressOf Control_KeyDown)
        AddHandler sender.Validating, New CancelEventHandler(AddressOf Control_Validating)
    End Sub

    Private Sub AddControlEventHandler2(ByRef sender As Control)
        AddHandler sender.Validating, New CancelEventHandler(AddressOf Control_Validating)
    End Sub

    ''' <summary>
    ''' Enter and Down move focus forward and Up moves it back by sending Tab or Shift+Tab to
    ''' whichever control has focus.
    ''' </summary>
    Private Sub Control_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Down
                SendKeys.Send("{TAB}")
            Case Keys.Up
                SendKeys.Send("+{TAB}")
        End Select

    End Sub

    Private Sub Control_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
        If sender.GetType.Name.ToLower = "textbox" Then
            Dim textboxTemp As TextBox = CType(sender, TextBox)
            ' Applies only to text boxes whose name contains "date" in any letter case. An empty
            ' box passes.
            If textboxTemp.Name.ToLower.IndexOf("date") >= 0 AndAlso textboxTemp.Text <> "" AndAlso IsDate(textboxTemp.Text) = False Then
                MessageBox.Show("日期格式錯誤！正確格式： yyyy/MM/dd", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' An unparseable date is overwritten with today's short date. e.Cancel is not set,
                ' so focus still leaves the box.
                textboxTemp.Text = Format(Today, "short date")
            End If
        End If
    End Sub

    Private Sub FormBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitControl()
    End Sub

    Private Sub FormBase_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        If Me.MdiParent Is Nothing Then Exit Sub
        ' MdiChildren still includes this closing form, so a length of 1 means it is the last open
        ' child.
        If Me.MdiParent.MdiChildren.Length > 1 Then Exit Sub

        Dim mdiChild As Control
        For Each mdiChild In Me.MdiParent.Controls
            If TypeOf mdiChild Is PictureBox AndAlso CType(mdiChild, PictureBox).Name = "pbxBackground" Then
                CType(mdiChild, PictureBox).Visible = True
            End If
        Next
    End Sub
End Class
