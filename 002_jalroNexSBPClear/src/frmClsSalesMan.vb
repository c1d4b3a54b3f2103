' A form that picks a begin and end salesman ID range, using a selection dialog opened from either
' combo box, then clears that range through clsSalesMan after a Yes/No confirmation.
Imports SBPDAL

Partial Public Class frmClsSalesMan
	Inherits WINBase.QueryFormBase
	
	Private Sub cboBegSalesManID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboEndSalesManID.MouseDown, cboBegSalesManID.MouseDown
		ShowSelectForm(sender)
	End Sub
	
    Private Sub ShowSelectForm(ByVal sender As Object)
        Dim frm As WINBase.frmSelectData
        ' The popup is placed under the clicked combo; x always follows txBegID's column, y
        ' follows the sender's own position.
        Dim x As Integer = 3 + Location.X + GroupBox1.Location.X + txBegID.Location.X
        Dim y As Integer = 23 + Location.Y + GroupBox1.Location.Y + sender.Location.Y + sender.Height

        ' Mid from character 7 drops the six-letter prefix, so both "cboBegSalesManID" and
        ' "cboEndSalesManID" pass "SalesManID".
        frm = New WINBase.frmSelectData(x, y, Mid(sender.name, 7))
        frm.SetParentForm = Me
        Select Case sender.name
            Case "cboBegSalesManID"
                frm.OriDataID = txBegID.Text
                If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' An OK result with an empty DataID leaves the textbox unchanged.
                    If frm.DataID <> "" Then
                        txBegID.Text = frm.DataID
                        txBegID.Focus()
                    End If
                End If
            Case "cboEndSalesManID"
                frm.OriDataID = txEndID.Text.Trim
                If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If frm.DataID <> "" Then
                        txEndID.Text = frm.DataID
                        txEndID.Focus()
                    End If
                End If
        End Select
    End Sub
	
    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' Button2 makes No the default, so pressing Enter cancels.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            Dim SalesMan As New clsSalesMan
            ' Both bounds are trimmed before ClearData.
            SalesMan.BegID = txBegID.Text.Trim
            SalesMan.EndID = txEndID.Text.Trim
            SalesMan.ClearData()
        End If

    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
		Me.Close()
	End Sub
End Class
