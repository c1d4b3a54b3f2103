Imports System.Reflection
Imports WINBase

''' <summary>WINBase's query, print and report forms, FormBase's date check and the controls.</summary>
Public Class BaseFormTests
    ''' <summary>A report window as a derived report form reads its header.</summary>
    Private Class Report
        Inherits ReportFormBase
        ''' <summary>
        ''' The test compares only from the first "|" onward, so the company name in the first field
        ''' is never checked. The fifth field reduces the report path to whether it ends in
        ''' "\Source\", and the sixth is the viewer's Dock.
        ''' </summary>
        Public Function Header() As String
            Return String.Join("|", GetCompanyName, GetAddress, GetTel, GetFax, GetReportPath.EndsWith("\Source\").ToString(), CRV.Dock.ToString())
        End Function
    End Class

    Private Class Query
        Inherits QueryFormBase
        ''' <summary>
        ''' Counts each QueryOK_Click event, so the test can check that pressing bnOK raises it
        ''' exactly once.
        ''' </summary>
        Public Clicked As Integer
        Private Sub OnOK(ByVal sender As Object, ByVal e As EventArgs) Handles Me.QueryOK_Click
            Clicked += 1
        End Sub
    End Class

    Private Class Print
        Inherits PrintFormBase
        ''' <summary>
        ''' Each event appends its own word, so the string records both which events fired and their
        ''' order: Ctrl+Y then Ctrl+Z gives "OKCancel".
        ''' </summary>
        Public Events As String = ""
        Private Sub OnOK(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PrintOK_Click
            Events &= "OK"
        End Sub
        Private Sub OnCancel(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PrintCancel_Click
            Events &= "Cancel"
        End Sub
    End Class

    ''' <summary>
    ''' Searches only the first top-level menu's items and returns the first one with the given
    ''' shortcut. First throws when no item has that shortcut, which fails the test.
    ''' </summary>
    Private Shared Function Menu(ByVal f As Form, ByVal shortcut As Shortcut) As MenuItem
        Return f.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem)().First(Function(m) m.Shortcut = shortcut)
    End Function

    <Fact>
    Public Sub QueryAndPrintFormsAnswerOKAndCancel()
        ' The list is filled in a fixed order (click count, dialog result after Ctrl+Z, event
        ' string), and the assertion matches it position by position.
        Dim results As New List(Of Object)
        UI.Run(Sub()
                   Dim q As New Query
                   q.Show()
                   CType(q.Controls.Find("bnOK", True)(0), Button).PerformClick()
                   results.Add(q.Clicked)
                   ' Ctrl+Z on the query form is expected to leave DialogResult as Cancel without
                   ' raising QueryOK_Click again.
                   Menu(q, Shortcut.CtrlZ).PerformClick()
                   results.Add(q.DialogResult)
                   q.Close()
                   Dim p As New Print
                   p.Show()
                   Menu(p, Shortcut.CtrlY).PerformClick()
                   Menu(p, Shortcut.CtrlZ).PerformClick()
                   results.Add(p.Events)
                   p.Close()
               End Sub)
        Assert.Equal(New Object() {1, DialogResult.Cancel, "OKCancel"}, results.ToArray())
    End Sub

    <Fact>
    Public Sub ReportHeaderComesFromTheParameters()
        ' The parameters below are written to the database, so it must exist first; Db.Start
        ' returns at once when an earlier test has already started it.
        Db.Start()
        Dim m As New MidaTo.MidaToObj
        m.UpdateSingleParameter("Address", "台北市")
        m.UpdateSingleParameter("Tel", "02-1234")
        Dim header As String = ""
        UI.Run(Sub()
                   Dim r As New Report
                   header = r.Header()
                   r.Dispose()
               End Sub)
        ' Expected tail: address, telephone, an empty fax, True for the path check, and Fill for
        ' the Dock.
        Assert.Equal("|台北市|02-1234||True|Fill", header.Substring(header.IndexOf("|")))
    End Sub

    <Fact>
    Public Sub BadDateIsReplacedByToday()
        Dim text As String = ""
        UI.Run(Sub()
                   ' Emptied first so that the Contains check at the end depends only on what this
                   ' form adds.
                   UI.Texts.Clear()
                   Dim f As New jalroNex.SBPClear.frmClsPurchase
                   f.Show()
                   UI.Pump()
                   Dim box As Control = f.Controls.Find("txBegDate", True)(0)
                   box.Focus()
                   ' Month 13 and day 45 cannot parse as yyyy/MM/dd. Moving focus to txEndDate is
                   ' expected to show the format message and put today's date in the box.
                   box.Text = "2024/13/45"
                   f.Controls.Find("txEndDate", True)(0).Focus()
                   UI.Pump()
                   text = box.Text
                   f.Close()
               End Sub)
        Assert.Contains("日期格式錯誤！正確格式： yyyy/MM/dd", UI.Texts)
        ' CDate parses the box text back, so the check does not depend on how the form formats
        ' today's date.
        Assert.Equal(Today, CDate(text))
    End Sub

    <Fact>
    Public Sub BackgroundPictureReturnsWhenTheLastChildCloses()
        ' Visibility after each close: still hidden while one child remains (False), shown after
        ' the last child closes (True).
        Dim shown As New List(Of Boolean)
        UI.Run(Sub()
                   Dim main As New Form With {.IsMdiContainer = True}
                   ' Starts hidden, so a True reading can only come from closing the children.
                   Dim pbx As New PictureBox With {.Name = "pbxBackground", .Visible = False}
                   main.Controls.Add(pbx)
                   main.Show()
                   Dim a As New jalroNex.SBPClear.frmClsSalesMan With {.MdiParent = main}
                   Dim b As New jalroNex.SBPClear.frmClsSupplier With {.MdiParent = main}
                   a.Show()
                   b.Show()
                   a.Close()
                   shown.Add(pbx.Visible)
                   b.Close()
                   shown.Add(pbx.Visible)
                   main.Close()
               End Sub)
        Assert.Equal(New Boolean() {False, True}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub TreeViewOpensAndClosesOnItsHeader()
        Dim heights As New List(Of Integer)
        Dim picked As Integer = 0
        UI.Run(Sub()
                   Dim f As New Form
                   Dim t As New ucTreeView("tv", "報表", New TreeNode() {New TreeNode("AR210"), New TreeNode("AR220")})
                   AddHandler t.NodeDoubleClick, Sub(s, e) picked += 1
                   f.Controls.Add(t)
                   f.Show()
                   UI.Pump()
                   heights.Add(t.Height)
                   ' OnClick is protected, so reflection calls it on Panel1 to act as a click on
                   ' the header without a real mouse.
                   Dim click As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
                   click.Invoke(t.Controls.Find("Panel1", True)(0), New Object() {EventArgs.Empty})
                   heights.Add(t.Height)
                   click.Invoke(t.Controls.Find("Panel1", True)(0), New Object() {EventArgs.Empty})
                   heights.Add(t.Height)
                   GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(t.Controls.Find("TreeView1", True)(0), New Object() {EventArgs.Empty})
                   f.Close()
               End Sub)
        Assert.Equal(30, heights(0))
        ' With two nodes shown, the open height must exceed 50. The second header click folds the
        ' control back to 30, and the single double-click on the tree raises NodeDoubleClick once.
        Assert.True(heights(1) > 30 + 2 * 10)
        Assert.Equal(30, heights(2))
        Assert.Equal(1, picked)
    End Sub

    <Fact>
    Public Sub MenuHidesAButtonAndPacksTheRest()
        Dim lefts As New List(Of Integer)
        UI.Run(Sub()
                   Dim f As New Form
                   Dim m As New ucMenu
                   f.Controls.Add(m)
                   f.Show()
                   ' Called before InitMenu, so InitMenu builds the bar with the Lookup button
                   ' hidden and packs the remaining buttons to the left.
                   m.HideMenuItem(ButtonType.Lookup)
                   m.InitMenu()
                   Dim bar As Control = m.Controls.Find("PanelBar", True)(0)
                   ' CompareTo(False) turns a Boolean into 0 for False and 1 for True, so both
                   ' flags fit the integer list. The expected {0, 8, 1} means the first bar
                   ' control is hidden, the second sits at Left 8, and bnAdd is enabled after the
                   ' click.
                   lefts.Add(bar.Controls(0).Visible.CompareTo(False))
                   lefts.Add(bar.Controls(1).Left)
                   GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(bar.Controls(0), New Object() {EventArgs.Empty})
                   lefts.Add(m.Controls.Find("bnAdd", True)(0).Enabled.CompareTo(False))
                   f.Close()
               End Sub)
        Assert.Equal(New Integer() {0, 8, 1}, lefts.ToArray())
    End Sub
End Class
