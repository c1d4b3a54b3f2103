''' <summary>
''' The DataSet that Customer.CreateDataSet fills.
''' </summary>
Public Class dsCustomer
    Inherits System.Data.DataSet
End Class
