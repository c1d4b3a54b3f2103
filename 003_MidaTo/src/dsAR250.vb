''' <summary>
''' The AR250 report table: one row a Customer, filled by the report class.
''' </summary>
Public Class dsAR250
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("AR250")
        tb.Columns.Add("CustomerID", GetType(String))
        tb.Columns.Add("CustomerAttribName", GetType(String))
        tb.Columns.Add("AR0030", GetType(Decimal))
        tb.Columns.Add("AR3160", GetType(Decimal))
        tb.Columns.Add("AR6190", GetType(Decimal))
        tb.Columns.Add("AR9120", GetType(Decimal))
        tb.Columns.Add("AR1200", GetType(Decimal))
        tb.Columns.Add("ARBalance", GetType(Decimal))
    End Sub
End Class
