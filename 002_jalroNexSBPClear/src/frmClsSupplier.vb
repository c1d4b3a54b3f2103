''' <summary>
''' Lets the user enter a beginning and ending supplier ID, typed or picked from a selection dialog
''' that opens on mouse-down of either combo box. After a Yes to the confirmation prompt, it hands
''' the trimmed range to clsSupplier.ClearData.
''' </summary>
Public Class frmClsSupplier

    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需要的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始化
    End Sub

    Private Sub cboBegSupplierID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboBegSupplierID.MouseDown, cboEndSupplierID.MouseDown
        Call ShowSelectForm(sender)
    End Sub

    Private Sub ShowSelectForm(ByVal sender As Object)
        Dim iX, iY As Integer
        ' X lines up with txBegID's column for both combos; Y places the dialog just below
        ' whichever combo was clicked.
        iX = 3 + Me.Location.X + GroupBox1.Location.X + txBegID.Location.X
        iY = 23 + Me.Location.Y + GroupBox1.Location.Y + sender.Location.Y + sender.Height
        ' Mid from position 4 drops the "cbo" prefix, e.g. "cboEndSupplierID" becomes
        ' "EndSupplierID".
        With New WINBase.frmSelectData(iX, iY, Mid(sender.name, 4))
            '將 this 傳入 SelectForm
            .SetParentForm = Me
            Select Case sender.name
                Case "cboBegSupplierID"
                    .OriDataID = txBegID.Text.Trim
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' A cancelled dialog or an empty DataID leaves the text box unchanged.
                        If Not .DataID = "" Then
                            txBegID.Text = .DataID
                            txBegID.Focus()
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                Case "cboEndSupplierID"
                    .OriDataID = txEndID.Text.Trim
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        If Not .DataID = "" Then
                            txEndID.Text = .DataID
                            txEndID.Focus()
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
            End Select
        End With
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' Button2 makes No the default, so pressing Enter does not confirm. Empty IDs are passed
        ' through unchecked.
        If MessageBox.Show("刪除的資料將無法再復原,確定要刪除這些資料?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim clsSupp As New clsSupplier
            clsSupp.BegID = txBegID.Text.Trim
            clsSupp.EndID = txEndID.Text.Trim
            clsSupp.ClearData()
        End If
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub
End Class
