''' <summary>
''' The DataSet that Product.CreateDataSet fills.
''' </summary>
Public Class dsProduct
    Inherits System.Data.DataSet
End Class
