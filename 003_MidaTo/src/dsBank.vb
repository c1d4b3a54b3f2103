''' <summary>
''' The DataSet that Bank.CreateDataSet fills: the Bank table with the columns of its SELECT.
''' </summary>
Public Class dsBank
    Inherits System.Data.DataSet

    Public Sub New()
        Dim tb As DataTable = Tables.Add("Bank")
        For Each c As String In New String() {"BankID", "BankAttribName", "BankName", "AccItemID"}
            tb.Columns.Add(c, GetType(String))
        Next
        tb.Columns("BankID").AllowDBNull = False
    End Sub
End Class
