''' <summary>
''' The AP230 report table: one row a Supplier, filled by the report class.
''' </summary>
Public Class dsAP230
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("AP230")
        tb.Columns.Add("SupplierID", GetType(String))
        tb.Columns.Add("SupplierAttribName", GetType(String))
        tb.Columns.Add("APBeginning", GetType(Decimal))
        tb.Columns.Add("APPeriod", GetType(Decimal))
        tb.Columns.Add("APPay", GetType(Decimal))
        tb.Columns.Add("APBalance", GetType(Decimal))
    End Sub
End Class
