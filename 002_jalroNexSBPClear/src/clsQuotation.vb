' Deletes QuotationMaster rows whose QuotationNo and QuotationDate fall inside a range the caller
' sets, in one DELETE with no transaction. Unset bounds cover numbers from empty up to Chr(255)
' and dates from 1911/1/1 through 2070/1/1. Callers set the write-only bounds and then call
' ClearData. ClearData binds all four bounds, runs the statement, shows the outcome in a message
' box, and returns True only on success.
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports SBPDAL

Public Class clsQuotation
    Inherits clsBase
    Private _BegID As String = ""
    Private _EndID As String = Chr(255)
    Private _BegDate As String = "1911/1/1"
    ''' <summary>
    ''' The default upper date here is 2070/1/1, not 9999/12/31 as in the other clearing classes. A
    ''' quotation dated 2070/1/2 therefore survives a clear when EndDate is not set.
    ''' </summary>
    Private _EndDate As String = "2070/1/1"

    Friend WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            _BegDate = If(IsDate(Value), Value, "1911/1/1")
        End Set
    End Property
    Friend WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            _EndDate = If(IsDate(Value), Value, "2070/1/1")
        End Set
    End Property
    Friend WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            _BegID = Value
        End Set
    End Property

    Friend WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' "Q10" is stored as "Q10" & Chr(255), so "Q105" still passes the <= test where
            ' Chr(255) sorts above digits.
            _EndID = Value & Chr(255)
        End Set
    End Property
    Friend Overrides Function ClearData() As Boolean

        Dim conn As SqlConnection = New SqlConnection(Me.ConnectionString)
        Dim intRowAffect As Integer = 0
        Dim strSQL As New StringBuilder
        strSQL.Append("DELETE  FROM QuotationMaster ")
        strSQL.Append("WHERE QuotationNo>=@BegID And QuotationNo <=@EndID ")
        ' The setters never store an empty date, so both conditions are always appended.
        If _BegDate <> "" Then
            strSQL.Append("And QuotationDate>=@BegDate ")
        End If
        If _EndDate <> "" Then
            strSQL.Append("And QuotationDate<=@EndDate ")
        End If
        Dim commandQuery As SqlCommand = New SqlCommand(strSQL.ToString, conn)
        commandQuery.Parameters.Add("@BegID", _BegID)
        commandQuery.Parameters.Add("@EndID", _EndID)
        commandQuery.Parameters.Add("@BegDate", _BegDate)
        commandQuery.Parameters.Add("@EndDate", _EndDate)
        Try
            conn.Open()
            intRowAffect = commandQuery.ExecuteNonQuery()
            MessageBox.Show("清除成功!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ClearData = True
        Catch ex As Exception
            MessageBox.Show("清除失敗!!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        conn.Close()

    End Function
End Class
