' Main window of the clearing tool: an MDI parent whose buttons each open one clearing form as a
' child window. Loading it first warns the user to back up the database. The quotation button asks
' for a Yes before opening its form. Panel2 and Label1 share hover handlers that switch the panel
' between two colors.
Partial Public Class frmClearMain

    ''' <summary>
    ''' Entry point. The single-threaded apartment attribute is required by Windows Forms, and Run
    ''' keeps the process alive until this form closes.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmClearMain)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Hover and idle colors for Panel2. MouseMove applies the first and MouseLeave the second.
    ''' </summary>
    Dim moveColor As Color = Color.Silver
    Dim leaveColor As Color = Color.Gray


    ''' <summary>
    ''' Label1 is wired to the same handler, so pointing at the label also highlights Panel2.
    ''' </summary>
    Private Sub Panel2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseMove, Label1.MouseMove
        Panel2.BackColor = moveColor
    End Sub


    Private Sub Panel2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel2.MouseLeave, Label1.MouseLeave
        Panel2.BackColor = leaveColor
    End Sub

    ''' <summary>
    ''' Each click creates a new child form, so repeated clicks open several copies under this
    ''' parent.
    ''' </summary>
    Private Sub bnSalesMan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSalesMan.Click
        Dim frm As New frmClsSalesMan
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCustomer.Click
        Dim frm As New frmClsCustomer
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnSupplier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSupplier.Click
        Dim frm As New frmClsSupplier
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnProduct.Click
        Dim frm As New frmClsProduct
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnAccountReceivable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAccountReceivable.Click
        Dim frm As New frmClsAccountReceivable
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnDelivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnDelivery.Click
        Dim frm As New frmClsDelivery
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnAccountPayable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAccountPayable.Click
        Dim frm As New frmClsAccountPayable
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnPurchase.Click
        Dim frm As New frmClsPurchase
        frm.MdiParent = Me
        frm.Show()
    End Sub

    Private Sub bnQuotation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnQuotation.Click
        ' Button2 makes No the default, so pressing Enter cancels. The form opens only on Yes.
        If MessageBox.Show("請確定您有下載更新報價系統,是否確定執行清檔?", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim frm As New frmClsQuotation
            frm.MdiParent = Me
            frm.Show()
        End If
    End Sub

    Private Sub frmClearMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The message box is modal, so this warning must be dismissed before the form can be used.
        MessageBox.Show("執行清檔作業前,請先執行資料庫備份!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub
End Class
