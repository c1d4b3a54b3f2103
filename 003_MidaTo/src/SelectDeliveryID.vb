' Lists one customer's deliveries whose AccountReceivable differs from Received. Set CustomerID
' first; CreateDataSet then runs one parameterised query and returns a DataSet holding a single
' DeliveryMaster table.
Imports SBPDAL
Imports System.Text
Imports System.Data.SqlClient

Public Class SelectDeliveryID
    Inherits DataObject
    Private strCustomerID As String = ""

    ''''''''''''''''''''''''
    'Write CustomerID(Set)
    'Parameters : String CustomerID
    ''''''''''''''''''''''''
    Public WriteOnly Property CustomerID() As String
        Set(ByVal Value As String)
            strCustomerID = Value
        End Set
    End Property

    Public Function CreateDataSet() As DataSet
        Dim strSQL As StringBuilder = New StringBuilder
        Dim myDataSet As DataSet = New DataSet()
        Dim sqlDa As SqlDataAdapter

        With strSQL
            .Append("SELECT DeliveryID , DeliveryDate, DeliveryProperty, AccountReceivable , Received , LimitDate ")
            .Append("FROM DeliveryMaster ")
            .Append("WHERE CustomerID = @CustomerID ")
            ' Deliveries whose receivable amount equals the amount received are left out.
            .Append("AND AccountReceivable <> Received")

            sqlDa = New SqlDataAdapter(.ToString, ConnectionString)
        End With

        sqlDa.SelectCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar, 8, "CustomerID")
        sqlDa.SelectCommand.Parameters("@CustomerID").Value = strCustomerID

        ' The adapter opens and closes its own connection during Fill.
        sqlDa.Fill(myDataSet, "DeliveryMaster")
        Return myDataSet
    End Function

End Class
