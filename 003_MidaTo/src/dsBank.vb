''' <summary>
''' The DataSet that Bank.CreateDataSet fills.
''' </summary>
Public Class dsBank
    Inherits System.Data.DataSet
End Class
