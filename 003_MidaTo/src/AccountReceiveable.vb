' Loads and saves accounts-receivable records held as a master table with detail rows keyed by
' ReceiveID. Callers set filter values through the write-only properties. CreateDataSet then
' builds one shared WHERE fragment with SetSQL, fills both tables using parameters bound by
' AddSelectCommand, relates the two tables, and calls SetSqlcommand to give both adapters their
' insert, delete and update commands. The save methods reuse those two adapters, so CreateDataSet
' must run before them; UpdateDataSet runs it itself when either adapter is missing. AddReceiveID
' and CheckReceiveID query the database directly to produce and test receive IDs.
Imports System.Text
Imports System.Data.SqlClient
Imports SBPDAL

Public Class AccountReceiveable
    Inherits DALBase

    ''' <summary>
    ''' These names serve both as the DataSet table names and as the keys the save methods use to
    ''' find the tables in the caller's DataSet.
    ''' </summary>
    Const MasterTableName As String = "AccountReceivableMaster"
    Const DetailTableName As String = "AccountReceivableDetail"
    ''' <summary>
    ''' Both adapters are created in CreateDataSet and kept, so the Run methods, UpdateMaster and
    ''' UpdateDataSet can reuse the write commands that SetSqlcommand attaches to them.
    ''' </summary>
    Private sdaReceivableMaster As SqlDataAdapter
    Private sdaReceivableDetail As SqlDataAdapter

    ''' <summary>
    ''' Filter values are kept as strings and bound by AddSelectCommand. An empty value makes SetSQL
    ''' leave its clause out. The ID and date bounds instead start at wide defaults, so those ranges
    ''' stay open until narrowed.
    ''' </summary>
    Private mstrBegID As String = ""
    ''' <summary>
    ''' Chr(255) serves as the default upper ID bound so that IDs made of ordinary characters
    ''' compare below it.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "9999/12/31"
    Private mstrCustomerName As String = ""
    Private mstrBankID As String = ""
    Private mstrBegDueDate As String = ""
    Private mstrEndDueDate As String = ""
    Private mstrBegCheckNo As String = ""
    Private mstrEndCheckNo As String = ""

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: 1. WriteBegDate(Set) - the Begain of Date to query
    '           2. WriteEndDate(Set) - the End of Date to query
    ' Parameters: strBegDate / stgEndDate - String, Date to query
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public WriteOnly Property BegDate() As String
        Set(ByVal strBegDate As String)
            mstrBegDate = strBegDate
            ' Any text that is not a date, including an empty string, falls back to the open
            ' default. So mstrBegDate is never empty and SetSQL always adds the ReceiveDate lower
            ' bound.
            mstrBegDate = IIf(IsDate(strBegDate), strBegDate, "1911/1/1").ToString
        End Set
    End Property

    Public WriteOnly Property EndDate() As String
        Set(ByVal strEndDate As String)
            mstrEndDate = strEndDate
            ' Non-date input falls back to the open upper default, so mstrEndDate is never empty
            ' and the ReceiveDate upper bound is always applied.
            mstrEndDate = IIf(IsDate(strEndDate), strEndDate, "9999/12/31").ToString
        End Set
    End Property


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: 1. WriteBegID(Set) - the Begain of ID to query
    '           2. WriteEndID(Set) - the End of ID to query
    ' Parameters: strBegID / stgEndID - String, ID to query
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public WriteOnly Property BegID() As String
        Set(ByVal strBegID As String)
            mstrBegID = strBegID
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal strEndID As String)
            ' Chr(255) is appended so that IDs beginning with the given value can still pass
            ' ReceiveID <= @EndID. With EndID "R100", the ID "R1005" compares below "R100" &
            ' Chr(255) wherever Chr(255) sorts after '5'.
            mstrEndID = strEndID + Chr(255)
        End Set
    End Property

    Public WriteOnly Property CustomerName() As String
        Set(ByVal strCustomerName As String)
            mstrCustomerName = strCustomerName
        End Set
    End Property

    Public WriteOnly Property BankID() As String
        Set(ByVal strBankID As String)
            mstrBankID = strBankID
        End Set
    End Property

    Public WriteOnly Property BegDueDate() As String
        Set(ByVal strBegDueDate As String)
            mstrBegDueDate = strBegDueDate
        End Set
    End Property

    Public WriteOnly Property EndDueDate() As String
        Set(ByVal strEndDueDate As String)
            mstrEndDueDate = strEndDueDate
        End Set
    End Property

    ''' <summary>
    ''' This sets the lower bound that SetSQL compares with NoteNo; EndNo sets the upper one.
    ''' </summary>
    Public WriteOnly Property BegNo() As String
        Set(ByVal strBegCheckNo As String)
            mstrBegCheckNo = strBegCheckNo
        End Set
    End Property

    Public WriteOnly Property EndNo() As String
        Set(ByVal strEndCheckNo As String)
            mstrEndCheckNo = strEndCheckNo
        End Set
    End Property

    ''' <summary>
    ''' Fills the master and detail tables under the same filter and returns the DataSet. Errors are
    ''' recorded through SetErrorMsg instead of thrown, so a failing query returns a DataSet holding
    ''' whatever tables were filled before the failure.
    ''' </summary>
    Public Overrides Function CreateDataSet() As DataSet
        Dim strConn As String = ConnectionString
        Dim strSQL As StringBuilder = New StringBuilder
        Dim myDataSet As DataSet
        Dim SQLHead As String
        Dim MasterTable, DetailTable As DataTable
        Dim DataRelation As DataRelation
        Dim strTableName As String
        Dim strRelationName As String

        myDataSet = New DataSet
        ' SetSQL is built once and appended to both queries, so detail rows are limited by the
        ' same conditions as their master rows.
        SQLHead = SetSQL()
        Try
            With strSQL
                .Remove(0, strSQL.Length)
                ' Style 111 of CONVERT turns ReceiveDate and DueDate into yyyy/mm/dd text, so
                ' these two columns reach the DataSet as strings rather than dates.
                .Append("SELECT  ReceiveID, CONVERT(Varchar,ReceiveDate,111) AS ReceiveDate, AccountReceivableMaster.CustomerID, ReceiveCash, ReceiveCheck, NoteNo,CONVERT(Varchar, DueDate,111) AS DueDate, BankID, AccountNo, Discount, Remittance, AccountReceivableMaster.Advance, Others, ReceiveAmount, TotalBalance, VoucID, ReceiveType , Customer.CustomerAttribName,AccountReceivableMaster.Notes  FROM  AccountReceivableMaster ")
                .Append("LEFT JOIN Customer ON AccountReceivableMaster.CustomerID = Customer.CustomerID ")
                ' The ID range is always applied. Every SetSQL fragment begins with "And" so it
                ' extends this WHERE clause, and each ends with a space so ORDER BY can follow
                ' directly.
                .Append("WHERE ReceiveID>=@BegID And ReceiveID <=@EndID ")
                .Append(SQLHead)
                .Append("ORDER BY AccountReceivableMaster.ReceiveID")
            End With

            sdaReceivableMaster = New SqlDataAdapter(strSQL.ToString, strConn)
            ' Parameters must be bound before Fill because the command text refers to them by
            ' name.
            AddSelectCommand(sdaReceivableMaster.SelectCommand)
            sdaReceivableMaster.Fill(myDataSet, MasterTableName)

            With strSQL
                .Remove(0, .Length)
                .Append("SELECT AccountReceivableDetail.* FROM AccountReceivableDetail ")
                ' The joins to the master and Customer tables let the SetSQL conditions, which
                ' name columns such as Customer.CustomerAttribName, be applied to detail rows.
                .Append("INNER JOIN AccountReceivableMaster ON AccountReceivableDetail.ReceiveID =AccountReceivableMaster.ReceiveID ")
                .Append("LEFT JOIN Customer ON AccountReceivableMaster.CustomerID = Customer.CustomerID ")

                .Append("WHERE AccountReceivableDetail.ReceiveID>=@BegID And AccountReceivableDetail.ReceiveID<=@EndID ")
                .Append(SQLHead)
                .Append("ORDER BY AccountReceivableDetail.ReceiveID , AccountReceivableDetail.DeliveryID")
            End With

            sdaReceivableDetail = New SqlDataAdapter(strSQL.ToString, strConn)
            AddSelectCommand(sdaReceivableDetail.SelectCommand)
            sdaReceivableDetail.Fill(myDataSet, DetailTableName)

            MasterTable = myDataSet.Tables(MasterTableName)
            DetailTable = myDataSet.Tables(DetailTableName)
            strRelationName = "ReceiveID"
            strTableName = "AccountReceive"
            DataRelation = CreateDataRelation(MasterTable, DetailTable, strRelationName, strTableName)
            ' The relation is added only after both Fill calls, because it links tables and
            ' columns that must already exist.
            myDataSet.Relations.Add(DataRelation)
            ' This runs the detail query again, into a table named
            ' "AccountReceivableMaster.AccountReceive" that is separate from the
            ' AccountReceivableDetail table filled above.
            sdaReceivableDetail.Fill(myDataSet, "AccountReceivableMaster.AccountReceive")
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try

        ' This runs even when a query failed, outside the Try block, so that the adapters are
        ' given their write commands for the save methods.
        SetSqlcommand()
        Return myDataSet

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: Set Account Receiveable's Where condition
    ' Parameters: 1. mstrBegID - Begain of Account receiveable ID
    '             2. mstrEndID - End of Account receiveable ID
    '             3. mstrBegDate - Begain of Account receiveable Date
    '             4. mstrEndDate - End of Account receiveable Date
    ' Returns: String
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Function SetSQL() As String

        ' Each filter adds a clause only when its value is non-empty. The date bounds are never
        ' empty, so every result starts with "And ReceiveDate>=@BegDate And ReceiveDate<=@EndDate
        ' " and any further clauses follow it.
        Dim strSQL As New StringBuilder

        With strSQL
            If mstrBegDate <> "" Then
                .Append("And ReceiveDate>=@BegDate ")
            End If
            If mstrEndDate <> "" Then
                .Append("And ReceiveDate<=@EndDate ")
            End If
            If mstrCustomerName <> "" Then
                ' This matches any part of the customer attribute name, because AddSelectCommand
                ' wraps the value in % signs.
                .Append("And Customer.CustomerAttribName Like @CustomerName ")
            End If
            If mstrBankID <> "" Then
                .Append("And BankID=@BankID ")
            End If
            If mstrBegDueDate <> "" Then
                .Append("And DueDate>=@BegDueDate ")
            End If
            If mstrEndDueDate <> "" Then
                .Append("And DueDate<=@EndDueDate ")
            End If
            If mstrBegCheckNo <> "" Then
                .Append("And NoteNo>=@BegCheckNo ")
            End If
            If mstrEndCheckNo <> "" Then
                .Append("And NoteNo<=@EndCheckNo ")
            End If
        End With
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Binds every filter value to the given SELECT command. It is called once for each adapter, so
    ''' both queries receive the same values.
    ''' </summary>
    Private Sub AddSelectCommand(ByVal cmd As SqlCommand)
        'new add parameters
        With cmd
            ' These eight parameters are added whether or not SetSQL used them; the command text
            ' refers only to those whose clause was appended.
            .Parameters.Add("@BegID", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 10)

            .Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@CustomerName", SqlDbType.NVarChar, 12)

            .Parameters.Add("@BankID", SqlDbType.VarChar, 8)
            .Parameters.Add("@BegCheckNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndCheckNo", SqlDbType.VarChar, 10)

            .Parameters("@BegID").Value = mstrBegID
            .Parameters("@EndID").Value = mstrEndID
            .Parameters("@BegDate").Value = mstrBegDate
            .Parameters("@EndDate").Value = mstrEndDate
            ' With CustomerName "Lee" the bound value is "%Lee%", so LIKE finds the name anywhere
            ' in CustomerAttribName.
            .Parameters("@CustomerName").Value = "%" & mstrCustomerName & "%"

            .Parameters("@BankID").Value = mstrBankID
            .Parameters("@BegCheckNo").Value = mstrBegCheckNo
            .Parameters("@EndCheckNo").Value = mstrEndCheckNo

            ' The due-date parameters are added under the same non-empty test that SetSQL uses for
            ' their clauses, so the command text and the parameter list agree.
            If mstrBegDueDate <> "" Then
                .Parameters.Add("@BegDueDate", SqlDbType.DateTime)
                .Parameters("@BegDueDate").Value = mstrBegDueDate
            End If
            If mstrEndDueDate <> "" Then
                .Parameters.Add("@EndDueDate", SqlDbType.DateTime)
                .Parameters("@EndDueDate").Value = mstrEndDueDate
            End If

        End With
    End Sub

      ' ----------------------------------------------------------
      ' Function to Set SqlCommand
      '
      ' Parameter : none
      ' Returns : none
      ' Calls :  AddMasterParameters , AddDetailParameters
      ' ----------------------------------------------------------

    Private Sub SetSqlcommand()
        ' One connection is shared by all six write commands. It is closed here again; the
        ' adapters' Update opens it for each call.
        Dim cmd As SqlCommand
        Dim strSQL As StringBuilder = New StringBuilder
        Dim Conn As SqlConnection

        Conn = New SqlConnection(ConnectionString)
        Conn.Open()

        ' Master Table
        With strSQL
            .Remove(0, .Length)
            ' Each placeholder is filled from the DataTable column of the same name, so an
            ' inserted row supplies its current value for every listed column.
            .Append("INSERT INTO AccountReceivableMaster " & _
                "(ReceiveID, ReceiveDate, CustomerID, ReceiveCash, " & _
                "ReceiveCheck, NoteNo, DueDate, BankID, AccountNo, " & _
                "Discount, Remittance, Advance, Others, ReceiveAmount, " & _
                "TotalBalance, VoucID, ReceiveType,Notes) VALUES " & _
                "(@ReceiveID, @ReceiveDate, @CustomerID, @ReceiveCash, " & _
                "@ReceiveCheck, @NoteNo, @DueDate, @BankID, @AccountNo, " & _
                "@Discount, @Remittance, @Advance, @Others, " & _
                "@ReceiveAmount, @TotalBalance, @VoucID, @ReceiveType,@Notes)")

            ' new create a command
            cmd = New SqlCommand(.ToString, Conn)
        End With
        ' Each command gets its own freshly built parameter set from AddMasterParameters rather
        ' than sharing one, since a SqlParameter can belong to only one command's collection.
        AddMasterParameters(cmd)
        sdaReceivableMaster.InsertCommand = cmd

        ' delete data
        With strSQL
            .Remove(0, .Length)
            .Append("DELETE FROM AccountReceivableMaster " & _
                "WHERE ReceiveID = @ReceiveID")

            ' new create a command
            cmd = New SqlCommand(.ToString, Conn)
        End With

        AddMasterParameters(cmd)
        sdaReceivableMaster.DeleteCommand = cmd

        With strSQL
            .Remove(0, .Length)
            .Append("UPDATE AccountReceivableMaster SET " & _
                "ReceiveID = @ReceiveID, ReceiveDate = @ReceiveDate, " & _
                "CustomerID = @CustomerID, ReceiveCash = @ReceiveCash, " & _
                "ReceiveCheck = @ReceiveCheck, NoteNo = @NoteNo, " & _
                "DueDate = @DueDate, BankID = @BankID, " & _
                "AccountNo = @AccountNo, Discount = @Discount, " & _
                "Remittance = @Remittance, Advance = @Advance, " & _
                "Others = @Others, ReceiveAmount = @ReceiveAmount, " & _
                "TotalBalance = @TotalBalance, VoucID = @VoucID, ReceiveType = @ReceiveType,Notes=@Notes ")

            ' The WHERE clause uses @oldReceiveID so that an edited key still finds its row. For a
            ' row changed from ReceiveID "A1" to "A2", @ReceiveID carries "A2" and @oldReceiveID
            ' carries "A1".
            .Append("WHERE ReceiveID = @oldReceiveID ")

            cmd = New SqlCommand(.ToString, Conn)
        End With

        AddMasterParameters(cmd)
        cmd.Parameters.Add("@oldReceiveID", SqlDbType.VarChar, 10, "ReceiveID")
        ' Original makes this parameter read the value the row had when it was loaded or last
        ' accepted, while the shared master parameters read the current value.
        cmd.Parameters("@oldReceiveID").SourceVersion = DataRowVersion.Original

        sdaReceivableMaster.UpdateCommand = cmd

        ' Detail Table
        ' insert data
        With strSQL
            .Remove(0, .Length)
            .Append("INSERT INTO AccountReceivableDetail" & _
                "(ReceiveID, DeliveryID, Balance) VALUES " & _
                "(@ReceiveID, @DeliveryID, @Balance) ")

            cmd = New SqlCommand(.ToString, Conn)
        End With

        AddDetailParameters(cmd)
        sdaReceivableDetail.InsertCommand = cmd

        ' delete data
        With strSQL
            .Remove(0, .Length)
            .Append("DELETE FROM AccountReceivableDetail " & _
                "WHERE ReceiveID = @ReceiveID AND DeliveryID = @DeliveryID")

            cmd = New SqlCommand(.ToString, Conn)
        End With

        AddDetailParameters(cmd)
        sdaReceivableDetail.DeleteCommand = cmd

        ' update data
        With strSQL
            .Remove(0, .Length)
            .Append("UPDATE AccountReceivableDetail SET " & _
                "ReceiveID = @ReceiveID, " & _
                "DeliveryID = @DeliveryID, " & _
                "Balance = @Balance " & _
                "WHERE (DeliveryID = @oldDeliveryID) AND (ReceiveID = @oldReceiveID)")

            cmd = New SqlCommand(.ToString, Conn)
        End With

        AddDetailParameters(cmd)
        ' The detail key is the pair ReceiveID and DeliveryID. Both old values are bound from the
        ' Original row version, so the row is located even if either part of the key changed.
        cmd.Parameters.Add("@oldReceiveID", SqlDbType.VarChar, 10, "ReceiveID").SourceVersion = DataRowVersion.Original
        cmd.Parameters.Add("@oldDeliveryID", SqlDbType.VarChar, 10, "DeliveryID").SourceVersion = DataRowVersion.Original
        sdaReceivableDetail.UpdateCommand = cmd
        Conn.Close()
    End Sub
      ' ----------------------------------------------------------
      ' Sub to Add Parameters for Master Table SqlCommand
      '
      ' Parameter : cmd SqlCommand
      ' Returns : None
      ' ----------------------------------------------------------
    Private Sub AddMasterParameters(ByVal cmd As SqlCommand)
        ' Master Table
        With cmd.Parameters
            ' Each parameter names its source column, from which the adapter reads the value for
            ' each row. The parameter names must match the placeholders in all three master
            ' commands.
            .Add("@ReceiveID", SqlDbType.VarChar, 10, "ReceiveID")
            .Add("@ReceiveDate", SqlDbType.DateTime, 10, "ReceiveDate")
            .Add("@CustomerID", SqlDbType.VarChar, 8, "CustomerID")
            .Add("@ReceiveCash", SqlDbType.Decimal, 9, "ReceiveCash")
            .Add("@ReceiveCheck", SqlDbType.Decimal, 9, "ReceiveCheck")
            .Add("@NoteNo", SqlDbType.VarChar, 10, "NoteNo")
            .Add("@DueDate", SqlDbType.DateTime, 10, "DueDate")
            .Add("@BankID", SqlDbType.VarChar, 8, "BankID")
            .Add("@AccountNo", SqlDbType.VarChar, 10, "AccountNo")
            .Add("@Discount", SqlDbType.Decimal, 9, "Discount")
            .Add("@Remittance", SqlDbType.Decimal, 9, "Remittance")
            .Add("@Advance", SqlDbType.Decimal, 9, "Advance")
            .Add("@Others", SqlDbType.Decimal, 9, "Others")
            .Add("@ReceiveAmount", SqlDbType.Decimal, 9, "ReceiveAmount")
            .Add("@TotalBalance", SqlDbType.Decimal, 9, "TotalBalance")
            .Add("@ReceiveType", SqlDbType.VarChar, 1, "ReceiveType")

            .Add("@VoucID", SqlDbType.VarChar, 10, "VoucID")
            .Add("@Notes", SqlDbType.VarChar, 100, "Notes")
        End With
    End Sub

    ' ----------------------------------------------------------
    ' Sub to Add Parameters for Detail Table SqlCommand
    '
    ' Parameter : cmd SqlCommand
    ' Returns : None
    ' ----------------------------------------------------------
    Private Sub AddDetailParameters(ByVal cmd As SqlCommand)
        ' Detail Table
        With cmd.Parameters
            ' This parameter set is used by all three detail commands; the update command then
            ' adds its two old-key parameters after these.
            .Add("@ReceiveID", SqlDbType.VarChar, 10, "ReceiveID")
            .Add("@DeliveryID", SqlDbType.VarChar, 10, "DeliveryID")
            .Add("@Balance", SqlDbType.Decimal, 9, "Balance")
        End With
    End Sub

    ' ----------------------------------------------------------
    ' Get Current AccountReceiveableID
    '
    ' Parameter : strCriterial  string
    '             which criterial to get AccountReceiveableID and cause the difference of Year and Month
    ' Returns : string
    ' ----------------------------------------------------------
    Public Function AddReceiveID(ByVal strCriterial As String) As String
        ' Builds the next receive ID from a prefix. The prefix is strCriterial itself, or today's
        ' date or a given date converted by Utility.AutoDateToString. The result is the highest
        ' existing ID with that prefix passed through Utility.AutoIncreseNo, or the prefix
        ' followed by "01" when no ID matches.
        Dim cmd As SqlCommand
        Dim Conn As SqlConnection
        Dim intLen As Integer
        Dim objUtility As Utility
        Dim dr As SqlDataReader
        Dim CurrentID As String = ""
        Dim strSQL As String
        Dim objNextUtility As Utility
        Dim strError As String

        objUtility = New Utility
        'to get maximum ID in current Year and Month
        If strCriterial = "" Then
            ' An empty criterion takes the current date as the prefix, and a date string is
            ' converted the same way; any other text is used as the prefix unchanged.
            strCriterial = objUtility.AutoDateToString(Today)
        ElseIf IsDate(strCriterial) Then
            strCriterial = objUtility.AutoDateToString(CDate(strCriterial))
        End If
        ' This is the result kept when no matching ID is found or the query fails: for prefix P it
        ' is P & "01".
        CurrentID = strCriterial & "01"

        intLen = Len(strCriterial)

        Try
            Conn = New SqlConnection(ConnectionString)
            Conn.Open()

            strSQL = ""
            strSQL &= "SELECT Max(ReceiveID) As MaxID FROM AccountReceivableMaster "
            If strCriterial <> "" Then
                ' Only the first intLen characters are compared. With a 6-character prefix the
                ' text reads LEFT(ReceiveID,6) = @Criterial, and MAX picks the highest ID among
                ' those starting with it.
                strSQL &= "WHERE LEFT(ReceiveID," & intLen.ToString & ") = @Criterial "
            End If
            cmd = New SqlCommand(strSQL, Conn)
            If strCriterial <> "" Then
                cmd.Parameters.Add("@Criterial", SqlDbType.VarChar, intLen).Value = strCriterial
            End If
            ' CloseConnection ties the connection to the reader, so dr.Close also closes Conn.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If dr.Read Then
                ' MAX returns one row holding NULL when no ID matches, so this DBNull test keeps
                ' the prefix & "01" default.
                If Not TypeOf dr("MaxID") Is System.DBNull Then
                    CurrentID = dr.GetString(0)
                    objNextUtility = New Utility
                    CurrentID = objNextUtility.AutoIncreseNo(CurrentID)
                End If
            End If
            dr.Close()
            Conn.Close()
        Catch ex As Exception
            ' The error text is kept only in a local variable; the caller receives the default ID
            ' and no error.
            strError = ex.Message
        End Try

        Return CurrentID
    End Function

    ' ----------------------------------------------------------
    ' Check AccountReceiveable's ID is exists or not in database
    '
    ' Parameter : CurrentID String
    ' Returns : Boolean
    ' Calls: sp_INVCheckReceiveID
    ' ----------------------------------------------------------
    Public Function CheckReceiveID(ByVal CurrentID As String) As Boolean
        ' Returns True when the scalar from sp_INVCheckReceiveID is 0, and False for any other
        ' number. If the procedure returns no rows, ExecuteScalar gives Nothing, CInt turns it
        ' into 0, and the result is True. Exceptions are not caught here.
        Dim Conn As New SqlConnection(ConnectionString)
        Dim cmd As New SqlCommand("sp_INVCheckReceiveID", Conn)

        Conn.Open()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@ReceiveID", SqlDbType.NVarChar, 10)
        cmd.Parameters("@ReceiveID").Value = CurrentID

        Dim bNotExists As Boolean = (CInt(cmd.ExecuteScalar) = 0)
        Conn.Close()
        Return bNotExists
    End Function

    ' ----------------------------------------------------------
    ' New DataObject
    '
    ' Parameter : inDS  DataSet
    ' Returns : Boolean
    ' ----------------------------------------------------------
    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            ' Additions go through UpdateDataSet, which saves master changes before detail changes
            ' so that new detail rows find their parent.
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function


    ' ----------------------------------------------------------
    ' Delete DataObject
    '
    ' Parameter : inDS  DataSet
    ' Returns : Boolean
    ' ----------------------------------------------------------
    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean

        '// Very Important: update the Detail table first! 
        '// because of the foreign key constraint
        Try
            ' Update sends every pending change in the table, not only deletions. GetChanges is
            ' Nothing when the table has no changes, so an unchanged table is skipped.
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then
                sdaReceivableDetail.Update(inDS, DetailTableName)
            End If

            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then
                sdaReceivableMaster.Update(inDS, MasterTableName)
            End If

        Catch Sqlex As SqlClient.SqlException
            SetErrorMsg(Sqlex.Message, Sqlex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
        ' True is also returned when neither table had any changes.
        Return True
    End Function

    ' ----------------------------------------------------------
    ' Modify DataObject
    '
    ' Parameter : inDS  DataSet
    ' Returns : Boolean
    ' ----------------------------------------------------------
    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Try
            Dim dt As DataTable

            ' Only Modified rows are sent, and GetChanges copies them into a separate table. The
            ' adapter accepts changes on that copy, so the rows in inDS stay marked Modified.
            dt = inDS.Tables(MasterTableName).GetChanges(DataRowState.Modified)
            If Not dt Is Nothing Then
                sdaReceivableMaster.Update(dt)
            End If

            dt = inDS.Tables(DetailTableName).GetChanges(DataRowState.Modified)
            If Not dt Is Nothing Then
                sdaReceivableDetail.Update(dt)
            End If

        Catch Sqlex As SqlClient.SqlException
            SetErrorMsg(Sqlex.Message, Sqlex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Sends all pending master-table changes and returns True only when at least one row was
    ''' affected. A missing table, no changes or an error each give False, and errors are recorded
    ''' through SetErrorMsg.
    ''' </summary>
    Public Function UpdateMaster(ByRef inDS As DataSet) As Boolean
        Dim bReturn As Boolean = False
        Dim rv As Integer
        Dim dt As DataTable

        Try
            dt = inDS.Tables(MasterTableName)
            If Not dt Is Nothing Then
                rv = sdaReceivableMaster.Update(dt)
            End If
            bReturn = (rv > 0)
        Catch sqlex As SqlException
            SetErrorMsg(sqlex.Message, sqlex.Number)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
        Return bReturn
    End Function

    ' ----------------------------------------------------------
    ' Update DataSet to Database
    '
    ' Parameter : inDS  DataSet
    ' Returns : Boolean
    ' Calls:  CreateDataSet
    ' ----------------------------------------------------------
    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        Dim success As Boolean = False

        If inDS Is Nothing Then
            Return False
        End If

        Try
            ' Internal flow, create adapters
            If sdaReceivableMaster Is Nothing Or sdaReceivableDetail Is Nothing Then
                ' CreateDataSet is run here only to create both adapters and their write commands.
                ' Its returned DataSet is discarded, and its queries use the current filter
                ' properties.
                CreateDataSet()
            End If

            ' Update the master table first
            If Not inDS.Tables(MasterTableName).GetChanges() Is Nothing Then
                ' Master rows are saved before detail rows so that new detail rows reference a
                ' ReceiveID that already exists; RunDeleteData uses the reverse order.
                sdaReceivableMaster.Update(inDS, MasterTableName)
            End If

            ' Update the detail table second
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then
                sdaReceivableDetail.Update(inDS, DetailTableName)
            End If

            ' This is reached only when both updates finished without throwing, including when
            ' there was nothing to save.
            success = True

        Catch sqlex As SqlException
            SetErrorMsg(sqlex.Message, sqlex.Number)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
        Return success
    End Function

End Class
