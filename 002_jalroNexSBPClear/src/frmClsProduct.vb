' Lets the user choose a start and end product ID, by typing or through a lookup dialog, and after
' confirmation passes the trimmed range to clsProduct, whose ClearData runs the deletion. Both
' combo boxes share one mouse-down handler, and ShowSelectForm uses the clicked control's name to
' decide which text box feeds and receives the lookup result.
Imports WINBase

Public Class frmClsProduct

    Public Sub New()
        MyBase.New()

        '此為 Windows 表單設計工具所需的呼叫。
        InitializeComponent()

    End Sub

    Private Sub ShowSelectForm(ByVal sender)

        ' Places the lookup dialog just below the clicked combo box; the X position always follows
        ' the start text box, whichever combo box was clicked.
        Dim XPos As Integer = 3 + Me.Location.X + Me.GroupBox1.Location.X + txBegProductID.Location.X
        Dim YPos As Integer = 23 + Me.Location.Y + Me.GroupBox1.Location.Y + sender.Location.Y + sender.Height
        ' Mid from character 7 drops the six-character prefix, so both "cboBegProductID" and
        ' "cboEndProductID" pass "ProductID".
        Dim SearchForm As WINBase.frmSelectData = New WINBase.frmSelectData(XPos, YPos, Mid(sender.name, 7))

        SearchForm.SetParentForm = Me

        Select Case sender.name
            Case "cboBegProductID" '起始品名編號
                SearchForm.OriDataID = txBegProductID.Text
                If SearchForm.ShowDialog() = DialogResult.OK Then
                    ' An OK with an empty DataID leaves the current text unchanged.
                    If SearchForm.DataID <> "" Then
                        txBegProductID.Text = SearchForm.DataID
                        txBegProductID.Focus()
                    End If
                End If
            Case "cboEndProductID" '終止品名編號
                SearchForm.OriDataID = txEndProductID.Text.Trim
                If SearchForm.ShowDialog() = DialogResult.OK Then
                    If SearchForm.DataID <> "" Then
                        txEndProductID.Text = SearchForm.DataID
                        txEndProductID.Focus()
                    End If
                End If
        End Select
    End Sub

    Private Sub cboBegProductID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboBegProductID.MouseDown, cboEndProductID.MouseDown
        Call ShowSelectForm(sender)
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' Button2 (No) is the default, so pressing Enter cancels instead of deleting.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim ClearObj As New clsProduct()
            ClearObj.BegID = txBegProductID.Text.Trim
            ClearObj.EndID = txEndProductID.Text.Trim
            ClearObj.ClearData()
        End If
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub
End Class
