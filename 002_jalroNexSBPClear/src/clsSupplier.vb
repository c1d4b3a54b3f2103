' Deletes a range of Supplier rows and reports the outcome in a message box. Callers set BegID and
' EndID, then call ClearData, which runs a parameterized DELETE between those two bounds.
Imports System.Text
Imports System.Data.SqlClient
Imports SBPDAL

Public Class clsSupplier
    Inherits clsBase
    Private _BegID As String = ""
    Friend WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            _BegID = Value
        End Set
    End Property
    Private _EndID As String = Chr(255)
    Friend WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Appending Chr(255) keeps IDs that begin with the end value in range. For an end
            ' value of S01 the bound becomes S01 plus that character, so S0105 is also deleted.
            _EndID = Value & Chr(255)
        End Set
    End Property


    Friend Overrides Function ClearData() As Boolean
        Dim sqlConnection1 As SqlConnection = New SqlConnection(Me.ConnectionString)
        Dim Sql As StringBuilder = New StringBuilder
        Dim RecordCount As Integer = 0
        Sql.Append("DELETE FROM Supplier ")
        Sql.Append("WHERE SupplierID >=@BegID AND SupplierID<=@EndID ")
        Dim cmd1 As SqlCommand = New SqlCommand(Sql.ToString, sqlConnection1)
        cmd1.Parameters.Add("@BegID", _BegID)
        cmd1.Parameters.Add("@EndID", _EndID)
        Try
            sqlConnection1.Open()
            RecordCount = cmd1.ExecuteNonQuery()
            MessageBox.Show("清除成功!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ClearData = True
        Catch ex As Exception
            MessageBox.Show("清除失敗!!" & ControlChars.CrLf & _
            "因為在其它的單據資料檔裡,有廠商的記錄,以致無法清除;請先清除其它單據資料,如:進貨單等。" _
            , "訊息", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try
        sqlConnection1.Close()
    End Function
End Class
