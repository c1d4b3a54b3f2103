' Deletes Product rows whose ProductID lies between BegID and EndID, in one DELETE with no
' transaction. Callers set the bounds before calling ClearData. The defaults cover every ID from
' empty up to Chr(255). ClearData returns True and shows a success message only when the statement
' completes.
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports SBPDAL
Public Class clsProduct
    Inherits clsBase
    Private _BegID As String = ""
    Private _EndID As String = Chr(255)
    Friend WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            _BegID = Value
        End Set
    End Property

    Friend WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' The Chr(255) suffix lets IDs that extend the given value pass the <= bound. Empty
            ' input leaves just Chr(255).
            _EndID = Value & Chr(255)
        End Set
    End Property
    Friend Overrides Function ClearData() As Boolean

        Dim conn As SqlConnection = New SqlConnection(Me.ConnectionString)
        Dim intRowAffect As Integer = 0
        Dim strSQL As New StringBuilder
        strSQL.Append("DELETE FROM Product ")
        strSQL.Append("WHERE ProductID >=@BegID AND ProductID<=@EndID ")
        Dim commandQuery As SqlCommand = New SqlCommand(strSQL.ToString, conn)
        commandQuery.Parameters.Add("@BegID", _BegID)
        commandQuery.Parameters.Add("@EndID", _EndID)

        Try
            conn.Open()
            intRowAffect = commandQuery.ExecuteNonQuery()
            MessageBox.Show("清除成功!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ClearData = True

        Catch ex As Exception
            ' Any failure tells the user that other documents, such as purchase or sales records,
            ' still use these products and must be cleared first. ClearData stays False.
            MessageBox.Show("清除失敗!!" & vbCrLf & "因為在其它的單據資料檔裡,有商品的記錄,以致無法清除;請先清除其它單據資料,如:進貨單、銷貨單等。", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        conn.Close()

    End Function
End Class
