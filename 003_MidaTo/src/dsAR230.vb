''' <summary>
''' The AR230 report table: one row a Customer, filled by the report class.
''' </summary>
Public Class dsAR230
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("AR230")
        tb.Columns.Add("CustomerID", GetType(String))
        tb.Columns.Add("CustomerAttribName", GetType(String))
        tb.Columns.Add("ARBeginning", GetType(Decimal))
        tb.Columns.Add("ARPeriod", GetType(Decimal))
        tb.Columns.Add("ARReceive", GetType(Decimal))
        tb.Columns.Add("ARBalance", GetType(Decimal))
    End Sub
End Class
