''' <summary>
''' The DataSet that AdjustOrder.CreateDataSet fills (AdjustMaster, AdjustDetail and their relation):
''' the two tables with the columns of their SELECTs.
''' </summary>
Public Class dsAdjustOrder
    Inherits System.Data.DataSet

    Public Sub New()
        Dim master As DataTable = Tables.Add("AdjustMaster")
        master.Columns.Add("AdjustNo", GetType(String)).AllowDBNull = False
        master.Columns.Add("AdjustDate", GetType(String))
        master.Columns.Add("Notes", GetType(String))
        Dim detail As DataTable = Tables.Add("AdjustDetail")
        detail.Columns.Add("AdjustNo", GetType(String)).AllowDBNull = False
        detail.Columns.Add("ProductID", GetType(String)).AllowDBNull = False
        detail.Columns.Add("ProductName", GetType(String))
        detail.Columns.Add("FinalQTY", GetType(Decimal))
        detail.Columns.Add("AdjustQTY", GetType(Decimal))
        detail.Columns.Add("Notes", GetType(String))
    End Sub
End Class
