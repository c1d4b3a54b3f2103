' Collects a receivable ID range and a date range, then, after confirmation, hands them to
' clsAccountReceivable.ClearData. Date pickers copy their value into text boxes. Clicking either
' ID combo opens a selection popup below it that fills the matching ID text box. Only these text
' boxes supply the values passed on.
Imports WINBase
Imports SBPDAL

Public Class frmClsAccountReceivable
    Inherits WINBase.QueryFormBase

    Private Sub dtBegDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtBegDate.ValueChanged
        ' The text box, not the picker, is what bnOK_Click reads.
        txBegDate.Text = Format(dtBegDate.Text, "Short Date")
        txBegDate.Focus()
    End Sub

    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        txEndDate.Text = Format(dtEndDate.Text, "Short Date")
        txEndDate.Focus()
    End Sub

    ''' <summary>
    ''' One handler serves both combos; ShowSelectForm branches on the sender's name.
    ''' </summary>
    Private Sub cboBegReceiveID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboBegReceiveID.MouseDown, cboEndReceiveID.MouseDown
        ShowSelectForm(sender)
    End Sub

    Private Sub ShowSelectForm(ByVal sender As Object)
        Dim intPositionX As Integer
        Dim intPositionY As Integer
        Dim strSenderName As String

        ' X always aligns with txBegID, so both popups open in the same column; only Y follows the
        ' clicked combo.
        intPositionX = 3 + Me.Location.X + GroupBox1.Location.X + txBegID.Location.X
        intPositionY = 23 + Me.Location.Y + GroupBox1.Location.Y + sender.Location.Y + sender.Height
        ' Mid(..., 4) drops the first three characters, so "cboEndReceiveID" becomes
        ' "EndReceiveID".
        Dim frmSelData As New WINBase.frmSelectData(intPositionX, intPositionY, Mid(sender.name, 4))
        frmSelData.SetParentForm = Me

        strSenderName = sender.name
        Select Case strSenderName
            Case "cboBegReceiveID"
                '詢問視窗
                frmSelData.OriDataID = txBegID.Text.Trim

                If frmSelData.ShowDialog = DialogResult.OK Then
                    ' An empty selection leaves the existing ID unchanged even after OK.
                    If frmSelData.DataID <> "" Then
                        txBegID.Text = frmSelData.DataID
                        txBegID.Focus()
                    End If
                End If

            Case "cboEndReceiveID"
                '詢問視窗
                frmSelData.OriDataID = txEndID.Text.Trim

                If frmSelData.ShowDialog = DialogResult.OK Then
                    If frmSelData.DataID <> "" Then
                        txEndID.Text = frmSelData.DataID
                        txEndID.Focus()
                    End If
                End If
        End Select
    End Sub

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' Button2 is the default, so pressing Enter answers No; only Yes proceeds.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim clsDal As New clsAccountReceivable()
            clsDal.BegID = txBegID.Text.Trim
            clsDal.EndID = txEndID.Text.Trim
            ' Dates are passed untrimmed, unlike the IDs.
            clsDal.BegDate = txBegDate.Text
            clsDal.EndDate = txEndDate.Text
            clsDal.ClearData()
        End If

    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Close()
    End Sub

End Class
