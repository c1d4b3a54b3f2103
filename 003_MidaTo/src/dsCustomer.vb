''' <summary>
''' The DataSet that Customer.CreateDataSet fills: the Customer table with the columns of its SELECT.
''' </summary>
Public Class dsCustomer
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("Customer")
        For Each c As String In New String() {"CustomerID", "CustomerAttribName", "CustomerName", "InvoiceNo", "Owner", "RocID", "ContactMan1", "ContactMan2", "ContactPhone1", "ContactPhone2", "Fax", "SalesManID", "ChineseName", "CustomerAddress", "DeliveryAddress", "InvoiceAddress", "PayDays", "CreditLine", "CreditBalance", "LastDeliveryDate", "Advance", "Notes"}
            tb.Columns.Add(c, If(Array.IndexOf(New String() {"PayDays", "CreditLine", "CreditBalance", "Advance"}, c) >= 0, GetType(Decimal), GetType(String)))
        Next
        tb.Columns("CustomerID").AllowDBNull = False
    End Sub
End Class
