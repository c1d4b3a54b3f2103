''' <summary>
''' The DataSet that SalesMan.CreateDataSet fills: the SalesMan table with all its columns.
''' </summary>
Public Class dsSalesMan
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("SalesMan")
        For Each c As String In New String() {"SalesManID", "ChineseName", "EnglishName", "ContactPhone", "MobilePhone", "ContactAddress", "EMail"}
            tb.Columns.Add(c, GetType(String))
        Next
        tb.Columns("SalesManID").AllowDBNull = False
    End Sub
End Class
