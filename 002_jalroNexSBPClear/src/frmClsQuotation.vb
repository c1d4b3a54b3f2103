''' <summary>
''' Clears quotation records in a range given by begin and end quotation numbers and begin and end
''' dates, after a confirmation prompt that warns the deletion is permanent. The date pickers write
''' into the date text boxes, which are what clsQuotation receives. Both lookup buttons share
''' ShowSelectForm, which opens a WINBase.frmSelectData list below the pressed button and copies any
''' non-empty pick into the matching number box.
''' </summary>
Public Class frmClsQuotation
    Inherits WINBase.QueryFormBase

#Region "Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Other Control Event Procedures"

    Private Sub dtBegDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtBegDate.ValueChanged
        txBegDate.Text = Format(dtBegDate.Text, "Short Date")
    End Sub

    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        ' This mirrors dtEndDate into txEndDate, the value that bnOK_Click reads.
        txEndDate.Text = Format(dtEndDate.Text, "Short Date")
    End Sub

#Region "SelectForm Configure"

    ''' <summary>
    ''' Both the begin button and the end button route here, with sender naming the one that was
    ''' pressed.
    ''' </summary>
    Private Sub cboBegQuotationNo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboEndQuotationNo.MouseDown, cboBegQuotationNo.MouseDown
        '****
        '功能：設定選項視窗呼叫時的座標連接呼叫程式
        '****
        Call ShowSelectForm(sender)
    End Sub

    Private Sub ShowSelectForm(ByVal sender As Object)
        '****
        '功能：顯示選項視窗
        '****
        Dim frm As WINBase.frmSelectData
        ' The popup's left edge always follows the begin text box, for both lookup
        ' buttons.
        Dim x As Integer = 3 + Me.Location.X + GroupBox1.Location.X + txBegQuotationNo.Location.X
        ' The vertical position adds the offsets of the form, the group box and the button plus
        ' the button's height, so the list opens below the button that was pressed.
        Dim y As Integer = 23 + Me.Location.Y + GroupBox1.Location.Y + sender.Location.Y + sender.Height

        ' Mid from position 4 drops the "cbo" prefix, so "cboBegQuotationNo" becomes
        ' "BegQuotationNo".
        frm = New WINBase.frmSelectData(x, y, Mid(sender.name, 4))
        frm.SetParentForm = Me

        Select Case sender.name
            Case "cboBegQuotationNo"
                frm.OriDataID = txBegQuotationNo.Text
                If frm.ShowDialog = DialogResult.OK AndAlso frm.DataID <> "" Then
                    txBegQuotationNo.Text = frm.DataID
                    txBegQuotationNo.Focus()
                End If

            Case "cboEndQuotationNo"
                frm.OriDataID = txEndQuotationNo.Text.Trim
                ' A cancelled dialog, or OK with no row selected, keeps the typed number.
                If frm.ShowDialog = DialogResult.OK AndAlso frm.DataID <> "" Then
                    txEndQuotationNo.Text = frm.DataID
                    txEndQuotationNo.Focus()
                End If

        End Select
    End Sub

#End Region

#End Region

#Region "BusinessLogic"

#Region "Event Procedure"

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' No is the default button, so a stray Enter keypress clears nothing.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim quotation As New clsQuotation
            quotation.BegID = txBegQuotationNo.Text.Trim
            quotation.EndID = txEndQuotationNo.Text.Trim
            ' The dates go through as the text boxes hold them, untrimmed.
            quotation.BegDate = txBegDate.Text
            quotation.EndDate = txEndDate.Text
            quotation.ClearData()
        End If
    End Sub


    ''' <summary>
    ''' Closing here sends nothing to clsQuotation.
    ''' </summary>
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

#End Region

#End Region

End Class
