''' <summary>
''' The DataSet that Supplier.CreateDataSet fills.
''' </summary>
Public Class dsSupplier
    Inherits System.Data.DataSet
End Class
