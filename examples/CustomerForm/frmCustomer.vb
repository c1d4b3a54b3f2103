''' <summary>
''' Example: a customer record form. WINBase's SingleFormBase gives the toolbar, moving, adding,
''' editing, deleting and saving; MidaTo's Customer reads the rows and saves them as its IDAL.
''' </summary>
Public Class frmCustomer
    Inherits WINBase.SingleFormBase

    Private objCustomer As New MidaTo.Customer
    Private dsCustomer As DataSet
    Friend WithEvents txCustomerID As New TextBox
    Friend WithEvents txCustomerAttribName As New TextBox
    Friend WithEvents txCustomerName As New TextBox

    ''' <summary>
    ''' Windows Forms needs the single-threaded apartment for the clipboard and the common dialogs.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Application.Run(New frmCustomer)
    End Sub

    Public Sub New()
        MyBase.New()
        Me.Text = "客戶資料"
        Dim captions() As String = {"客戶編號", "客戶簡稱", "客戶名稱"}
        Dim boxes() As TextBox = {txCustomerID, txCustomerAttribName, txCustomerName}
        For i As Integer = 0 To 2
            Me.Controls.Add(New Label With {.Text = captions(i), .Location = New Point(24, 80 + i * 32), .Size = New Size(80, 23)})
            boxes(i).Location = New Point(112, 80 + i * 32)
            boxes(i).Size = New Size(240, 23)
            ' The name is set so that RunLoadData can bind each box by name: Substring(2) drops
            ' "tx", so "txCustomerName" binds to the Customer.CustomerName column.
            boxes(i).Name = Choose(i + 1, "txCustomerID", "txCustomerAttribName", "txCustomerName").ToString
            Me.Controls.Add(boxes(i))
        Next
    End Sub

    Protected Overrides Sub RunLoadData()
        Dim dal As SBPIDAL.IDAL = objCustomer
        dsCustomer = objCustomer.CreateDataSet()
        InitDataAccessObject(dsCustomer, "Customer", dal)
        ControlDataCount()
        For Each box As TextBox In New TextBox() {txCustomerID, txCustomerAttribName, txCustomerName}
            ' The old binding is cleared so that a repeated load does not add a second Text
            ' binding, which Windows Forms rejects.
            box.DataBindings.Clear()
            ' The data member "Customer.X" goes through the table name, so every box follows the
            ' one current row of dsCustomer's Customer table.
            box.DataBindings.Add("Text", dsCustomer, "Customer." & box.Name.Substring(2))
        Next
    End Sub

    Protected Overrides Sub RunControlEnabled()
        SetControlEnabled(Me)
    End Sub
End Class
