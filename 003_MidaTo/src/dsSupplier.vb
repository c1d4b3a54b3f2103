''' <summary>
''' The DataSet that Supplier.CreateDataSet fills: the Supplier table with the columns of its SELECT.
''' </summary>
Public Class dsSupplier
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("Supplier")
        For Each c As String In New String() {"SupplierID", "SupplierAttribName", "SupplierName", "InvoiceNo", "Owner", "RocID", "Phone1", "Phone2", "Fax", "ContactName1", "ContactName2", "CompanyAddress", "DeliveryAddress", "InvoiceAddress", "LastPurchaseDate", "PayDays", "Prepaid", "Notes"}
            tb.Columns.Add(c, If(c = "PayDays" OrElse c = "Prepaid", GetType(Decimal), GetType(String)))
        Next
        tb.Columns("SupplierID").AllowDBNull = False
    End Sub
End Class
