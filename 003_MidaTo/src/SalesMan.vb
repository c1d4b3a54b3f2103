' Reads and writes SalesMan rows through one SqlDataAdapter held in sdaSalesMan. Callers set the
' write-only filter properties and then call CreateDataSet. It builds a filtered SELECT ordered by
' ID, fills a dsSalesMan and attaches insert, delete and update commands to the same adapter.
' RunAddData, RunDeleteData and RunModifyData all end in UpdateDataSet, which pushes the DataSet's
' pending changes through that adapter and builds the adapter first if CreateDataSet has not run.
' AddSalesManID proposes the next ID from the current maximum, and CheckSalesManID asks a stored
' procedure about a given ID.
Option Explicit On 
Imports System.Data.SqlClient
Imports System.text
Imports SBPDAL
Public Class SalesMan
    Inherits DALBase
    ''' <summary>
    ''' Created by CreateDataSet and reused by UpdateDataSet; stays Nothing until the first
    ''' CreateDataSet call.
    ''' </summary>
    Private sdaSalesMan As SqlDataAdapter
    ''' <summary>
    ''' Copied from the inherited ConnectionString when the object is created; every select and
    ''' write command built here connects with it.
    ''' </summary>
    Private StrConnectionString As String = ConnectionString
    ''' <summary>
    ''' With neither ID bound set, the range test runs from the empty string up to Chr(255) alone.
    ''' </summary>
    Private mstrBegID As String = ""
    Private mstrEndID As String = Chr(255)
    Private mstrChineseName As String = ""

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) follows the given end ID so that longer IDs sharing it as a prefix still
            ' pass the SalesManID<=@EndID test. This relies on a collation that sorts Chr(255)
            ' after ordinary characters; for example, "A012" passes under end ID "A0".
            mstrEndID = Value + Chr(255)
        End Set
    End Property

    Public WriteOnly Property ChineseName() As String
        Set(ByVal Value As String)
            ' A trailing % makes a starts-with pattern for LIKE, so "Chen" matches "Chen" and
            ' "Cheng". Setting an empty string still stores "%", which is non-empty and so turns
            ' the name filter on.
            mstrChineseName = Value + "%"
        End Set
    End Property

    Public Overrides Function CreateDataSet() As DataSet
        Dim sdsSalesMan As New dsSalesMan
        Dim sbSQLStr As New StringBuilder

        sbSQLStr.Remove(0, sbSQLStr.Length)
        sbSQLStr.Append("SELECT * FROM SalesMan ")
        sbSQLStr.Append("WHERE SalesManID>=@BegID And SalesManID<=@EndID ")
        ' The name condition is appended only when ChineseName holds something. The @ChineseName
        ' parameter below is added either way and simply goes unreferenced otherwise.
        If Not mstrChineseName = "" Then
            sbSQLStr.Append("And ChineseName Like @ChineseName ")
        End If
        sbSQLStr.Append("ORDER BY SalesManID")

        sdaSalesMan = New SqlDataAdapter(sbSQLStr.ToString, StrConnectionString)
        With sdaSalesMan.SelectCommand
            .Parameters.Add("@BegID", SqlDbType.VarChar, 4)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 4)
            .Parameters.Add("@ChineseName", SqlDbType.VarChar, 8)
            .Parameters("@BegID").Value = mstrBegID
            .Parameters("@EndID").Value = mstrEndID
            .Parameters("@ChineseName").Value = mstrChineseName
        End With
        ' Fill opens and closes the adapter's own connection and loads the rows into the typed
        ' set's SalesMan table.
        sdaSalesMan.Fill(sdsSalesMan, "SalesMan")
        ' Must follow the adapter's creation above, because SetSqlCommand attaches its commands to
        ' sdaSalesMan; each CreateDataSet call therefore replaces the earlier adapter and its
        ' commands.
        SetSqlCommand()

        Return sdsSalesMan

    End Function

    ''' <summary>
    ''' Builds the three write commands on one connection opened here and closed at the end. The
    ''' commands keep that connection, and the adapter opens and closes it itself during Update.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim sbsqlstr As New StringBuilder
        Dim scmdInsert As SqlCommand
        Dim scmdDelete As SqlCommand
        Dim scmdUpdate As SqlCommand
        Dim sprmParam As SqlParameter
        Dim scnDAL As New SqlConnection(StrConnectionString)

        scnDAL.Open()

        '----------   insert   ----------
        sbsqlstr.Remove(0, sbsqlstr.Length)
        sbsqlstr.Append("INSERT INTO SalesMan(SalesManID, ChineseName, EnglishName, ContactPhone, ")
        sbsqlstr.Append("MobilePhone, ContactAddress, EMail) ")
        sbsqlstr.Append("VALUES (@SalesManID, @ChineseName, @EnglishName, @ContactPhone, @MobilePhone, ")
        ' The trailing SELECT returns the stored row after the insert, which the adapter can copy
        ' back into the inserted DataRow.
        sbsqlstr.Append("@ContactAddress, @EMail); SELECT SalesManID, ChineseName, EnglishName, ")
        sbsqlstr.Append("ContactPhone, MobilePhone, ContactAddress, EMail ")
        sbsqlstr.Append("FROM SalesMan ")
        sbsqlstr.Append("WHERE (SalesManID = @SalesManID)")
        scmdInsert = New SqlCommand(sbsqlstr.ToString, scnDAL)
        SetSQL(scmdInsert)
        sdaSalesMan.InsertCommand = scmdInsert

        '---------- Delete ----------
        sbsqlstr.Remove(0, sbsqlstr.Length)
        sbsqlstr.Append("DELETE FROM SalesMan ")
        ' The delete removes the row only when every stored column still equals the value bound to
        ' its @old parameter. Each nullable column also matches when both sides are NULL, since =
        ' never matches NULL.
        sbsqlstr.Append("WHERE (SalesManID = @oldSalesManID) AND (ChineseName = @oldChineseName) AND ")
        sbsqlstr.Append("(ContactAddress = @oldContactAddress OR @oldContactAddress IS NULL AND ContactAddress IS NULL) AND ")
        sbsqlstr.Append("(ContactPhone = @oldContactPhone OR @oldContactPhone IS NULL AND ContactPhone IS NULL) AND ")
        sbsqlstr.Append("(EMail = @oldEMail OR @oldEMail IS NULL AND EMail IS NULL) AND ")
        sbsqlstr.Append("(EnglishName = @oldEnglishName OR @oldEnglishName IS NULL AND EnglishName IS NULL) AND ")
        sbsqlstr.Append("(MobilePhone = @oldMobilePhone OR @oldMobilePhone IS NULL AND MobilePhone IS NULL)")
        scmdDelete = New SqlCommand(sbsqlstr.ToString, scnDAL)
        SetSQL(scmdDelete)
        scmdDelete.Parameters("@SalesManID").SourceVersion = DataRowVersion.Original
        sdaSalesMan.DeleteCommand = scmdDelete

        '---------- Update ----------
        sbsqlstr.Remove(0, sbsqlstr.Length)
        sbsqlstr.Append("UPDATE SalesMan SET SalesManID = @SalesManID, ChineseName = @ChineseName, ")
        sbsqlstr.Append("EnglishName = @EnglishName, ContactPhone = @ContactPhone, MobilePhone = @MobilePhone, ")
        sbsqlstr.Append("ContactAddress = @ContactAddress, EMail = @EMail ")
        ' @oldSalesManID is bound to the Original row version below, so an edited SalesManID still
        ' locates the stored row while SET writes the new value.
        sbsqlstr.Append("WHERE (SalesManID = @oldSalesManID) ")
        scmdUpdate = New SqlCommand(sbsqlstr.ToString, scnDAL)
        Call SetSQL(scmdUpdate)
        scmdUpdate.Parameters("@oldSalesManID").SourceVersion = DataRowVersion.Original
        sdaSalesMan.UpdateCommand = scmdUpdate

        scnDAL.Close()
    End Sub

    Private Sub SetSQL(ByVal cmd As SqlCommand)

        With cmd.Parameters
            .Add("@SalesManID", SqlDbType.VarChar, 4, "SalesManID")
            .Add("@ChineseName", SqlDbType.VarChar, 8, "ChineseName")
            .Add("@EnglishName", SqlDbType.VarChar, 15, "EnglishName")
            .Add("@ContactPhone", SqlDbType.VarChar, 20, "ContactPhone")
            .Add("@MobilePhone", SqlDbType.VarChar, 10, "MobilePhone")
            .Add("@ContactAddress", SqlDbType.VarChar, 50, "ContactAddress")
            .Add("@EMail", SqlDbType.VarChar, 30, "EMail")
            .Add("@oldSalesManID", SqlDbType.VarChar, 4, "SalesManID")
            .Add("@oldChineseName", SqlDbType.VarChar, 8, "ChineseName")
            .Add("@oldEnglishName", SqlDbType.VarChar, 15, "EnglishName")
            .Add("@oldContactPhone", SqlDbType.VarChar, 20, "ContactPhone")
            .Add("@oldMobilePhone", SqlDbType.VarChar, 10, "MobilePhone")
            .Add("@oldContactAddress", SqlDbType.VarChar, 50, "ContactAddress")
            .Add("@oldEMail", SqlDbType.VarChar, 30, "EMail")
        End With

    End Sub

    '流水號自動增一
    Public Function AddSalesManID(ByVal strCriterial As String) As String
        ' Finds MAX(SalesManID), optionally among IDs whose leading characters equal the trimmed
        ' criterion, and passes that maximum through Utility.AutoIncreseNo to get the next ID.
        Dim objUtility As New Utility
        Dim cnTemp As New SqlConnection(ConnectionString)
        Dim sqlComm As SqlCommand
        Dim sbsqlstr As New StringBuilder
        Dim drTemp As SqlDataReader
        Dim strNewID As String = ""

        sbsqlstr.Remove(0, sbsqlstr.Length)
        sbsqlstr.Append("SELECT MAX(SalesManID) AS MaxID ")
        sbsqlstr.Append(" From SalesMan  ")
        '----If have classification
        strCriterial = strCriterial.Trim
        If Not strCriterial = "" Then
            ' The prefix length is written into the SQL text from the criterion's length, while
            ' the prefix itself goes in as a parameter; criterion "A1" gives
            ' LEFT(SalesManID,2)=@Criterial.
            sbsqlstr.Append("WHERE LEFT(SalesManID," & strCriterial.Length.ToString & ")=@Criterial")
        End If

        Try
            cnTemp.Open()
            sqlComm = New SqlCommand(sbsqlstr.ToString, cnTemp)
            sqlComm.Parameters.Add("@Criterial", SqlDbType.VarChar).Value = strCriterial
            drTemp = sqlComm.ExecuteReader(CommandBehavior.SingleRow)
            If drTemp.Read() Then
                ' MAX returns one row holding NULL when no ID matches, so the DBNull test, not
                ' Read, detects an empty table or prefix.
                If Not TypeOf (drTemp("MaxID")) Is System.DBNull Then
                    strNewID = CType(drTemp("MaxID"), String).Trim
                    strNewID = objUtility.AutoIncreseNo(strNewID)
                End If
            End If
            drTemp.Close()
            cnTemp.Close()
        Catch ex As Exception
            ' The error is recorded, not thrown, which leaves strNewID empty so the defaults below
            ' still supply an ID.
            SetErrorMsg(ex.Message)
        End Try

        ' With no match and no criterion the ID is "0001". With criterion "A1" it is "A1" handed
        ' to Utility.FullString with width 4.
        If strNewID = "" Then
            If strCriterial = "" Then
                strNewID = "0001"
            Else
                strNewID = strCriterial
                strNewID = objUtility.FullString(strNewID, 4)
            End If
        End If

        Return strNewID
    End Function

    ''' <summary>
    ''' Returns True only when the stored procedure's scalar is 0. A procedure that returns no row
    ''' gives Nothing, which CInt converts to 0, so that case also reads as True.
    ''' </summary>
    Public Function CheckSalesManID(ByVal CurrentID As String) As Boolean
        Dim cnTemp As New SqlConnection(ConnectionString)
        Dim sccTemp As SqlCommand

        sccTemp = New SqlCommand("sp_INVCheckSalesManID", cnTemp)
        cnTemp.Open()
        sccTemp.CommandType = CommandType.StoredProcedure
        With sccTemp
            .Parameters.Add("@SalesManID", SqlDbType.VarChar, 4)
            .Parameters("@SalesManID").Value = CurrentID
        End With
        CheckSalesManID = IIf(CInt(sccTemp.ExecuteScalar()) = 0, True, False)
        cnTemp.Close()
    End Function

    ''' <summary>
    ''' Add, delete and modify all call UpdateDataSet, so each one sends every pending change in the
    ''' SalesMan table, of any kind, not only its own. This catch sees only what escapes
    ''' UpdateDataSet's own handlers.
    ''' </summary>
    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            SetErrorMsg(e.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            SetErrorMsg(e.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            SetErrorMsg(e.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False with no error message when inDS is Nothing, since the function value is still
    ''' unassigned at the early exit.
    ''' </summary>
    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        If inDS Is Nothing Then
            Exit Function
        End If

        Dim strTempTable As String
        strTempTable = "SalesMan"
        UpdateDataSet = False

        Try
            ' Builds the adapter and its write commands on demand. This also runs the SELECT with
            ' whatever filters are set and discards the filled set.
            If sdaSalesMan Is Nothing Then
                CreateDataSet()
            End If
            ' Update applies each added, modified and deleted row of the SalesMan table through
            ' the matching command; True is set only after it returns.
            sdaSalesMan.Update(inDS, strTempTable)
            UpdateDataSet = True
        Catch SqlExp As SqlException
            ' SQL errors also pass their server error number to SetErrorMsg, which other errors
            ' lack.
            SetErrorMsg(SqlExp.Message, SqlExp.Number)
        Catch excp As Exception
            SetErrorMsg(excp.Message)
        End Try
    End Function
End Class
