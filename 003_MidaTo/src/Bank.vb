' Reads and writes rows of the Bank table through one shared SqlDataAdapter. CreateDataSet builds
' the select from the BegID, EndID and BankAttribName filters and fills a dsBank. It then has
' SetSqlCommand attach insert, delete and update commands to the same adapter. The Run*Data
' methods pass the changed DataSet to UpdateDataSet, which builds the adapter through
' CreateDataSet if no select has run yet. AddBankID proposes the next BankID, and CheckBankID asks
' a stored procedure about a given ID.
Option Strict On
Imports System.Data.SqlClient
Imports System.Text
Imports SBPDAL

Public Class Bank
    Inherits DALBase

    ''' <summary>
    ''' Created by CreateDataSet, given its write commands by SetSqlCommand and used by
    ''' UpdateDataSet; it stays Nothing until CreateDataSet runs.
    ''' </summary>
    Private sdaSY110 As SqlDataAdapter
    Private mStrBegID As String = ""
    ''' <summary>
    ''' With these defaults the lower bound is empty and the upper bound is Chr(255), so unless
    ''' BegID or EndID is set the range filter narrows nothing where Chr(255) sorts after the IDs'
    ''' characters.
    ''' </summary>
    Private mStrEndID As String = Chr(255)
    Private mStrBankAttribName As String = ""

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mStrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) is appended so IDs that start with the given value stay in range; EndID
            ' "B1" gives the bound "B1" & Chr(255), which "B100" compares below where that
            ' character sorts after digits.
            mStrEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property BankAttribName() As String
        Set(ByVal Value As String)
            mStrBankAttribName = Value
        End Set
    End Property

    Public Overrides Function CreateDataSet() As DataSet

        Dim MyDataSet As New dsBank
        Dim SQL As StringBuilder = New StringBuilder
        '-- Select Command
        SQL.Remove(0, SQL.Length)
        SQL.Append("SELECT BankID, BankAttribName, BankName, AccItemID FROM Bank ")
        SQL.Append("WHERE BankID>=@BegID And BankID<=@EndID ")
        If mStrBankAttribName <> "" Then 'bank attribute choosed
            SQL.Append("AND BankAttribName LIKE @BankAttribName ")
        End If
        SQL.Append("ORDER BY BankID;")
        sdaSY110 = New SqlDataAdapter(SQL.ToString, ConnectionString)
        With sdaSY110.SelectCommand
            .Parameters.Add("@BegID", SqlDbType.VarChar, 8)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 8)
            .Parameters.Add("@BankAttribName", SqlDbType.VarChar, 100)
            .Parameters("@BegID").Value = mStrBegID
            .Parameters("@EndID").Value = mStrEndID
            ' Wrapped in % for a contains match, so "Dep" becomes "%Dep%"; the parameter is added
            ' either way, but the query only reads it when the LIKE clause was appended.
            .Parameters("@BankAttribName").Value = "%" & mStrBankAttribName & "%"
        End With
        sdaSY110.Fill(MyDataSet, "Bank")
        SetSqlCommand()                 'Cmd for insert, delete, update
        Return MyDataSet
    End Function

    ''' <summary>
    ''' Insert and update take their values from the current row through SetCmd's source-column
    ''' mappings. The connection opened here is attached to all three commands, and the adapter
    ''' opens it again when Update runs.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim conn As New SqlConnection(ConnectionString)
        conn.Open()
        Dim SQL As StringBuilder = New StringBuilder
        '----- InsertCommand -----
        SQL.Remove(0, SQL.Length)
        SQL.Append("INSERT INTO Bank(BankID, BankAttribName, BankName, AccItemID) ")
        SQL.Append("VALUES (@BankID, @BankAttribName, @BankName, @AccItemID) ")
        Dim cmdINS As New SqlCommand(SQL.ToString, conn)
        '修改---add 業主要求de取消user關係
        'setInsUpdCmd 没有parameter（user）transfer
        SetCmd(cmdINS)
        sdaSY110.InsertCommand = cmdINS

        '----- DeleteCommand -----
        SQL.Remove(0, SQL.Length)
        Dim cmdDEL As New SqlCommand("DELETE FROM Bank WHERE BankID = @BankID", conn)
        ' The key comes from the Original row version, so a row whose BankID was edited before
        ' deletion is still found by its stored key.
        Dim param As SqlParameter = cmdDEL.Parameters.Add("@BankID", SqlDbType.VarChar, 8, "BankID")
        param.SourceVersion = DataRowVersion.Original
        sdaSY110.DeleteCommand = cmdDEL

        '----- UpdateCommand -----
        SQL.Append("UPDATE Bank SET BankID = @BankID, BankAttribName = @BankAttribName, BankName = @BankName, AccItemID = @AccItemID ")
        SQL.Append("WHERE (BankID = @OldBankID)")
        Dim cmdUPD As New SqlCommand(SQL.ToString, conn)
        ' SetCmd maps @BankID to the current value, so an update can change the key; @OldBankID,
        ' which comes from the Original version, picks the stored row.
        SetCmd(cmdUPD)
        '修改---add 業主要求de取消user關係
        'setInsUpdCmd 没有parameter（user）transfer
        cmdUPD.Parameters.Add(New SqlParameter("@OldBankID", SqlDbType.VarChar, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "BankID", DataRowVersion.Original, Nothing))
        param.SourceVersion = DataRowVersion.Original
        sdaSY110.UpdateCommand = cmdUPD
        conn.Close()
    End Sub
    '修改---add 業主要求de取消user關係
    'setInsUpdCmd 没有parameter（user）transfer
    Private Sub SetCmd(ByRef cmd As SqlCommand)
        ' Each parameter names its source column, so the adapter fills it from the row being
        ' written.
        cmd.Parameters.Add(New SqlParameter("@BankID", SqlDbType.VarChar, 8, "BankID"))
        cmd.Parameters.Add(New SqlParameter("@BankAttribName", SqlDbType.VarChar, 100, "BankAttribName"))
        cmd.Parameters.Add(New SqlParameter("@BankName", SqlDbType.VarChar, 100, "BankName"))
        cmd.Parameters.Add(New SqlParameter("@AccItemID", SqlDbType.VarChar, 9, "AccItemID"))
    End Sub

    ''' <summary>
    ''' With a prefix, the highest BankID that starts with it goes through Utility.AutoIncreseNo;
    ''' without one, the highest ID overall does. If no ID is found or the query fails, the result
    ''' is "0001" without a prefix, or else the prefix passed to FullString with 7.
    ''' </summary>
    Public Function AddBankID(ByVal strCriterial As String) As String
        Dim objUti As New Utility
        Dim CurrentID As String = ""
        Dim conn As New SqlConnection(ConnectionString)
        Dim sql As New StringBuilder
        Dim rdr As SqlDataReader

        '取最大號 maxID
        sql.Remove(0, sql.Length)
        sql.Append("SELECT MAX(BankID) AS MaxID  From Bank  ")
        strCriterial = strCriterial.Trim()
        If strCriterial <> "" Then
            ' Only the prefix length goes into the SQL text; the prefix itself is a parameter, so
            ' "A1" yields LEFT(BankID,2)=@Criterial.
            sql.Append("WHERE LEFT(BankID," & strCriterial.Length.ToString() & ")=@Criterial")
        End If

        Try
            conn.Open()
            Dim cmd As New SqlCommand(sql.ToString(), conn)
            If strCriterial <> "" Then
                cmd.Parameters.AddWithValue("@Criterial", strCriterial)
            End If
            rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If rdr.Read Then
                ' MAX over no matching rows returns one NULL row, which leaves CurrentID empty and
                ' sends control to the fallback.
                If Not TypeOf (rdr("MaxID")) Is DBNull Then
                    CurrentID = CType(rdr("MaxID"), String).Trim()
                    CurrentID = objUti.AutoIncreseNo(CurrentID)
                End If
            End If
            rdr.Close()
            conn.Close()
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try

        If CurrentID = "" Then
            If strCriterial = "" Then
                CurrentID = "0001"
            Else
                CurrentID = strCriterial
                CurrentID = objUti.FullString(CurrentID, 7)
            End If
        End If

        Return CurrentID
    End Function
    '檢查該銀行其key值是否存在
    Public Function CheckBankID(ByVal CurrentID As String) As Boolean
        ' Returns True only when the procedure's scalar converts to 0, and False for any other
        ' number.
        Dim conn As New SqlConnection(ConnectionString)
        Dim cmd As New SqlCommand("sp_INVCheckBankID", conn)
        Dim ReturnID As Integer
        Dim FindKey As Boolean

        conn.Open()
        cmd.CommandType = CommandType.StoredProcedure

        '-- 設定參數
        cmd.Parameters.Add("@BankID", SqlDbType.VarChar, 8)
        cmd.Parameters("@BankID").Value = CurrentID
        ReturnID = CType(cmd.ExecuteScalar, Integer)
        If ReturnID = 0 Then
            FindKey = True
        Else
            FindKey = False
        End If
        conn.Close()
        Return FindKey
    End Function
    ''' <summary>
    ''' Add, delete and modify all run the same adapter Update; each row's RowState decides which
    ''' SQL it gets.
    ''' </summary>
    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean

        If inDS Is Nothing Then
            Return False
        End If

        Dim TableName As String = "Bank"
        Dim blnUpdSuccess As Boolean = False

        Try
            ' Without a prior CreateDataSet the adapter has no commands, so one is built here,
            ' which also runs the select and discards its result.
            If sdaSY110 Is Nothing Then
                CreateDataSet()
            End If
            sdaSY110.Update(inDS, TableName)
            blnUpdSuccess = True

        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
        Return blnUpdSuccess
    End Function
End Class
