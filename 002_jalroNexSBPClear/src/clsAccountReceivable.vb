' Deletes accounts-receivable records whose receive ID and receive date fall inside a range the
' caller sets, detail rows first and then master rows. Callers set the write-only range properties
' before calling ClearData. Unset bounds default to IDs from empty up to Chr(255) and to dates
' from 1911/1/1 to 9999/12/31. ClearData sends both DELETE statements as one batch sharing four
' parameters and runs them in a single transaction. It shows the outcome in a message box and
' returns True only when the commit succeeds.
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports SBPDAL
Public Class clsAccountReceivable
    Inherits clsBase
    Private _BegID As String = ""
    Private _EndID As String = Chr(255)
    Private _BegDate As String = "1911/1/1"
    Private _EndDate As String = "9999/12/31"

    Friend WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            ' Text that IsDate rejects, including an empty string, resets the bound to 1911/1/1,
            ' so the field is never empty.
            _BegDate = If(IsDate(Value), Value, "1911/1/1")
        End Set
    End Property
    Friend WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            _EndDate = If(IsDate(Value), Value, "9999/12/31")
        End Set
    End Property
    Friend WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            _BegID = Value
        End Set
    End Property

    Friend WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' The Chr(255) suffix keeps IDs that extend the given end value inside the <= bound.
            ' For example, "R200" becomes "R200" & Chr(255), so "R2001" still matches where
            ' Chr(255) sorts above digits.
            _EndID = Value & Chr(255)
        End Set
    End Property
    Friend Overrides Function ClearData() As Boolean

        Dim conn As SqlConnection = New SqlConnection(Me.ConnectionString)
        Dim intRowAffect As Integer = 0
        Dim strSQL As New StringBuilder
        ' Detail rows are picked through the join with their master, so they must go before the
        ' masters. Once a master is deleted, its details no longer match the join.
        strSQL.Append("DELETE AccountReceivableDetail  FROM AccountReceivableDetail INNER JOIN  ")
        strSQL.Append("AccountReceivableMaster ON AccountReceivableDetail.ReceiveID = AccountReceivableMaster.ReceiveID  ")
        strSQL.Append("WHERE AccountReceivableDetail.ReceiveID>=@BegID And AccountReceivableDetail.ReceiveID <=@EndID ")
        ' Because the date fields are never empty, these conditions are always added.
        If _BegDate <> "" Then
            strSQL.Append("And ReceiveDate>=@BegDate ")
        End If
        If _EndDate <> "" Then
            strSQL.Append("And ReceiveDate<=@EndDate ")
        End If
        strSQL.Append("DELETE  FROM AccountReceivableMaster ")
        strSQL.Append("WHERE ReceiveID>=@BegID And ReceiveID <=@EndID ")
        If _BegDate <> "" Then
            strSQL.Append("And ReceiveDate>=@BegDate ")
        End If
        If _EndDate <> "" Then
            strSQL.Append("And ReceiveDate<=@EndDate ")
        End If
        Dim commandQuery As SqlCommand = New SqlCommand(strSQL.ToString, conn)
        commandQuery.Parameters.Add("@BegID", _BegID)
        commandQuery.Parameters.Add("@EndID", _EndID)
        commandQuery.Parameters.Add("@BegDate", _BegDate)
        commandQuery.Parameters.Add("@EndDate", _EndDate)
        Dim transaction As SqlTransaction = Nothing
        Try
            conn.Open()
            ' Both deletes commit together: a refused header delete keeps its details too.
            transaction = conn.BeginTransaction()
            commandQuery.Transaction = transaction
            ' One call runs both statements of the batch.
            intRowAffect = commandQuery.ExecuteNonQuery()
            transaction.Commit()
            MessageBox.Show("清除成功!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ClearData = True
        Catch ex As Exception
            ' No rollback is tried when Open fails before a transaction exists. ClearData then
            ' remains False.
            If Not transaction Is Nothing Then transaction.Rollback()
            MessageBox.Show("清除失敗!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' The connection is closed on both paths, since the Catch does not rethrow.
        conn.Close()

    End Function
End Class
