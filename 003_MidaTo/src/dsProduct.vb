''' <summary>
''' The DataSet that Product.CreateDataSet fills: the Product table with the columns of its SELECT
''' and the two dates that its save commands also write.
''' </summary>
Public Class dsProduct
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("Product")
        tb.Columns.Add("ProductID", GetType(String)).AllowDBNull = False
        tb.Columns.Add("ProductName", GetType(String))
        tb.Columns.Add("SafeStock", GetType(Decimal))
        tb.Columns.Add("Quantity", GetType(Decimal))
        tb.Columns.Add("Price", GetType(Single))
        For Each c As String In New String() {"UserNo", "ModUser", "Unit", "Notes", "HProductID", "HItemSpec"}
            tb.Columns.Add(c, GetType(String))
        Next
        tb.Columns.Add("LastPurchaseDate", GetType(Date))
        tb.Columns.Add("LastDeliveryDate", GetType(Date))
    End Sub
End Class
