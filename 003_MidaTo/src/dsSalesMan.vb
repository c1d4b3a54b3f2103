''' <summary>
''' The DataSet that SalesMan.CreateDataSet fills.
''' </summary>
Public Class dsSalesMan
    Inherits System.Data.DataSet
End Class
