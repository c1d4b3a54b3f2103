''' <summary>
''' Collects a payment ID range and a date range and, after the user confirms a deletion warning,
''' passes them to clsAccountPayable.ClearData. The date pickers copy their value into text boxes,
''' and mouse-down on either combo box opens a selection popup whose chosen ID fills the matching
''' text box.
''' </summary>
Public Class frmClsAccountPayable
    Inherits WINBase.QueryFormBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub dtBegDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtBegDate.ValueChanged
        ' Shows the picker's date in short-date format in the text box, so the text box holds the
        ' value later passed on.
        Me.txBegDate.Text = Format(Me.dtBegDate.Text, "Short Date")
        Me.txBegDate.Focus()
    End Sub
    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        Me.txEndDate.Text = Format(Me.dtEndDate.Text, "Short Date")
        Me.txEndDate.Focus()
    End Sub

    Private Sub cboBegPaymentID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboBegPaymentID.MouseDown, cboEndPaymentID.MouseDown

        ShowSelectForm(sender)

    End Sub
    Private Sub ShowSelectForm(ByVal sender As Object)
        Dim iX As Integer
        Dim iY As Integer
        ' The popup goes just below the clicked combo box, aligned horizontally with txBegID for
        ' both combos.
        iX = 3 + Me.Location.X + Me.GroupBox1.Location.X + Me.txBegID.Location.X
        iY = 23 + Me.Location.Y + Me.GroupBox1.Location.Y + sender.Location.Y + sender.Height
        ' Mid from position 4 drops the "cbo" prefix, so "cboEndPaymentID" becomes "EndPaymentID".
        Dim frmData As New WINBase.frmSelectData(iX, iY, Mid(sender.name, 4))
        frmData.SetParentForm = Me
        Select Case sender.name
            Case "cboBegPaymentID"
                frmData.OriDataID = Me.txBegID.Text.Trim
                ' The text box changes only on OK with a non-empty ID, so cancelling keeps the
                ' previous value.
                If frmData.ShowDialog = Windows.Forms.DialogResult.OK AndAlso frmData.DataID <> "" Then
                    Me.txBegID.Text = frmData.DataID
                    Me.txBegID.Focus()
                End If
            Case "cboEndPaymentID"
                frmData.OriDataID = Me.txEndID.Text.Trim
                If frmData.ShowDialog = Windows.Forms.DialogResult.OK AndAlso frmData.DataID <> "" Then
                    Me.txEndID.Text = frmData.DataID
                    Me.txEndID.Focus()
                End If
        End Select
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        frmData.Dispose()
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click

        ' Button2 makes No the default, so pressing Enter does not delete.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

            Dim myaccount As New clsAccountPayable
            With myaccount
                .BegID = Me.txBegID.Text.Trim
                .EndID = Me.txEndID.Text.Trim
                .BegDate = Me.txBegDate.Text
                .EndDate = Me.txEndDate.Text
                .ClearData()
            End With

        End If
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub
End Class
