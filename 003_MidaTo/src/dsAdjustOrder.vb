''' <summary>
''' The DataSet that AdjustOrder.CreateDataSet fills (AdjustMaster, AdjustDetail and their relation).
''' </summary>
Public Class dsAdjustOrder
    Inherits System.Data.DataSet
End Class
