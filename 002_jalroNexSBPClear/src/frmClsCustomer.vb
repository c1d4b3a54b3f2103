''' <summary>
''' A query form that picks a beginning and ending customer ID, from typed text or from a selection
''' dialog opened under either combo box, then asks for confirmation and passes the trimmed range to
''' clsCustomer.ClearData. The ID text boxes are the only state the picker and the OK button share.
''' </summary>
Public Class frmClsCustomer
    Inherits WINBase.QueryFormBase

    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定

    End Sub
#Region "SelectData"
    ''' <summary>
    ''' Both combo boxes share this handler, so pressing either one opens the selection dialog.
    ''' </summary>
    Private Sub cboBegCustomerID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboBegCustomerID.MouseDown, cboEndCustomerID.MouseDown
        ShowSelectForm(sender)
    End Sub

    Private Sub ShowSelectForm(ByVal sender As Object)
        Dim selForm As WINBase.frmSelectData
        Dim sLeft, [sTop] As Integer
        ' Both pickers align with txBegID's left edge, while the top edge sits just below
        ' whichever combo box was clicked.
        sLeft = (3 + Me.Location.X + GroupBox1.Location.X + Me.txBegID.Location.X)
        [sTop] = (23 + Me.Location.Y + GroupBox1.Location.Y + sender.Location.Y + sender.Height)

        ' Mid from position 4 drops the three-character prefix, so "cboEndCustomerID" becomes
        ' "EndCustomerID".
        selForm = New WINBase.frmSelectData(sLeft, [sTop], Mid(sender.name, 4))
        selForm.SetParentForm = Me
        Select Case sender.name
            Case "cboBegCustomerID"
                selForm.OriDataID = txBegID.Text.Trim
                If selForm.ShowDialog = DialogResult.OK Then
                    ' An empty selection keeps the existing ID.
                    If Not selForm.DataID = "" Then
                        txBegID.Text = selForm.DataID
                        txBegID.Focus()
                    End If
                End If
            Case "cboEndCustomerID"
                selForm.OriDataID = txEndID.Text.Trim
                If selForm.ShowDialog = DialogResult.OK Then
                    If Not selForm.DataID = "" Then
                        txEndID.Text = selForm.DataID
                        txEndID.Focus()
                    End If
                End If
        End Select
    End Sub
#End Region

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' Button2 makes No the default, so pressing Enter never deletes.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = MsgBoxResult.Yes Then
            '確定刪除這些資料
            Dim oCust As New clsCustomer
            ' Both range bounds must be set before ClearData runs.
            oCust.BegID = txBegID.Text.Trim
            oCust.EndID = txEndID.Text.Trim
            oCust.ClearData()
        End If
    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

End Class
