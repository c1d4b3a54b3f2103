' Loads supplier payment records into a DataSet, one master row per PaymentID plus detail rows of
' PurchaseID and Balance, filtered by the write-only properties, and writes DataSet changes back
' to both tables. Callers set the filters, then call CreateDataSet, which fills both tables,
' relates them on PaymentID and, through SetSqlCommand, gives the two adapters held in fields
' their insert, update and delete commands. The add, modify and delete overrides and UpdateMaster
' reuse those adapters, so CreateDataSet must run first; UpdateDataSet calls it itself when either
' adapter is missing. AddPaymentID proposes the next payment number, CheckPaymentID reports
' whether a stored procedure returns 0 for a number, and SelectPurchaseID lists a supplier's
' purchases whose AccountPayable differs from Paid.
Option Strict Off
Option Explicit On 
Imports System.Text
Imports SBPDAL
Imports System.Data.SqlClient
Public Class AccountPayable
    Inherits DALBase
    Private Const MasterTableName As String = "AccountPayableMaster"
    Private Const DetailTableName As String = "AccountPayableDetail"
    ''' <summary>
    ''' Shared by CreateDataSet, which creates them and fills from them, and by every update method,
    ''' which sends changes through the commands SetSqlCommand attaches.
    ''' </summary>
    Private sdaPayableMaster, sdaPayableDetail As SqlDataAdapter
    Private mstrBegID As String = ""
    ''' <summary>
    ''' Default upper ID bound, so with no EndID set every PaymentID passes the range test.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    ''' <summary>
    ''' The two PayDate bounds default to a very wide range, so the PayDate conditions in SetSQL
    ''' filter nothing until a caller narrows them.
    ''' </summary>
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "9999/12/31"
    Private mstrSupplierName As String = ""
    Private mstrBankID As String = ""
    ''' <summary>
    ''' The due-date and check-number bounds stay empty unless set, and an empty value leaves its
    ''' condition out of SetSQL.
    ''' </summary>
    Private mstrBegDueDate As String = ""
    Private mstrEndDueDate As String = ""
    Private mstrBegCheckNo As String = ""
    Private mstrEndCheckNo As String = ""
    Public WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            mstrBegDate = Value
            ' Input that is not a date falls back to the default bound instead of becoming empty,
            ' so SetSQL always adds the PayDate condition; for example "abc" becomes "1911/1/1".
            mstrBegDate = IIf(IsDate(Value), Value, "1911/1/1").ToString
        End Set
    End Property
    Public WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            mstrEndDate = Value
            ' Same fallback for the upper bound: a non-date value becomes "9999/12/31".
            mstrEndDate = IIf(IsDate(Value), Value, "9999/12/31").ToString
        End Set

    End Property
    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property
    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) is appended so IDs that extend the given value, such as AP010205 for
            ' AP0102, still fall at or below the bound, as with the default.
            mstrEndID = Value + Chr(255)
        End Set
    End Property
    Public WriteOnly Property SupplierName() As String
        Set(ByVal Value As String)
            mstrSupplierName = Value
        End Set
    End Property
    Public WriteOnly Property BankID() As String
        Set(ByVal Value As String)
            mstrBankID = Value
        End Set
    End Property
    Public WriteOnly Property BegDueDate() As String
        Set(ByVal Value As String)
            mstrBegDueDate = Value
        End Set
    End Property
    Public WriteOnly Property EndDueDate() As String
        Set(ByVal Value As String)
            mstrEndDueDate = Value
        End Set
    End Property
    Public WriteOnly Property BegNo() As String
        Set(ByVal Value As String)
            mstrBegCheckNo = Value
        End Set
    End Property
    Public WriteOnly Property EndNo() As String
        Set(ByVal Value As String)
            mstrEndCheckNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs the master query, then a detail query with the same filters, then relates the two
    ''' tables. Any exception is recorded through SetErrorMsg, and the method still builds the
    ''' update commands and returns what was filled.
    ''' </summary>
    Public Overrides Function CreateDataSet() As DataSet
        Dim strConnectionString As String = ConnectionString
        Dim sbSql As New System.Text.StringBuilder
        Dim inDS As New DataSet
        ' Built once and appended to both queries, so master and detail rows are selected by the
        ' same filters.
        Dim strCriterial As String = SetSQL()
        Try
            With sbSql
                .Remove(0, .Length)
                .Append("SELECT PaymentID, CONVERT(Varchar,PayDate,111) AS PayDate, ")
                .Append("AccountPayableMaster.SupplierID, PayCash, PayCheck, ")
                .Append("NoteNo, CONVERT(Varchar,DueDate,111) AS DueDate, ")
                .Append("BankID, AccountNo, Discount, Remittance, AccountPayableMaster.Prepaid, ")
                .Append("Others, PayAmount, TotalBalance, VoucID, PrepaidType , ")
                .Append("Supplier.SupplierAttribName,AccountPayableMaster.Notes ")
                .Append("FROM AccountPayableMaster ")
                .Append("LEFT JOIN Supplier ON AccountPayableMaster.SupplierID = Supplier.SupplierID ")
                .Append("WHERE PaymentID>=@BegID And PaymentID<=@EndID ")
                .Append(strCriterial)
            End With
            sdaPayableMaster = New SqlDataAdapter(sbSql.ToString, strConnectionString)
            ' The adapter's own select command gets the parameter values, so later fills reuse the
            ' filters that held when this method ran.
            AddSelectCommand(sdaPayableMaster.SelectCommand)
            sdaPayableMaster.Fill(inDS, MasterTableName)

            With sbSql
                .Remove(0, .Length)
                .Append("SELECT AccountPayableDetail.* ")
                .Append("From AccountPayableDetail ")
                ' The joins let the shared criteria, which name PayDate,
                ' Supplier.SupplierAttribName, BankID, DueDate and NoteNo, resolve in the detail
                ' query as well.
                .Append("INNER JOIN AccountPayableMaster ON AccountPayableDetail.PaymentID = AccountPayableMaster.PaymentID ")
                .Append("LEFT JOIN Supplier ON AccountPayableMaster.SupplierID = Supplier.SupplierID ")
                .Append("WHERE AccountPayableDetail.PaymentID>=@BegID And AccountPayableDetail.PaymentID<=@EndID ")
                .Append(strCriterial)
            End With
            sdaPayableDetail = New SqlDataAdapter(sbSql.ToString, strConnectionString)
            AddSelectCommand(sdaPayableDetail.SelectCommand)
            sdaPayableDetail.Fill(inDS, DetailTableName)

            Dim parent As DataTable = inDS.Tables(MasterTableName)
            Dim child As DataTable = inDS.Tables(DetailTableName)
            ' Parent and child are linked on PaymentID under the relation name AccountPayable, so
            ' each master row can reach its detail rows.
            Dim relation As DataRelation = CreateDataRelation(parent, child, "PaymentID", "AccountPayable")


            inDS.Relations.Add(relation)

            sdaPayableDetail.Fill(inDS, "AccountPayableMaster.AccountPayable")

        Catch SqlEx As Exception
            ' Any failure here is recorded for GetMessage; the method still goes on to build the
            ' update commands and returns whatever was filled.
            Dim strErrmsg As String = SqlEx.Message
            SetErrorMsg(strErrmsg)
        End Try

        ' Runs even after a failed fill, so the adapters get their write commands whenever they
        ' were created.
        SetSqlCommand()

        Return inDS
    End Function
    Private Function SetSQL() As String
        Dim sbSql As New System.Text.StringBuilder
        If mstrBegDate <> "" Then
            sbSql.Append("And PayDate>=@BegDate ")
        End If
        If mstrEndDate <> "" Then
            sbSql.Append("And PayDate<=@EndDate ")
        End If
        If mstrSupplierName <> "" Then
            sbSql.Append("And Supplier.SupplierAttribName LIKE @SupplierName ")
        End If
        If mstrBankID <> "" Then
            sbSql.Append("And BankID=@BankID ")
        End If
        If mstrBegDueDate <> "" Then
            sbSql.Append("And DueDate>=@BegDueDate ")
        End If
        If mstrEndDueDate <> "" Then
            sbSql.Append("And DueDate<=@EndDueDate ")
        End If
        If mstrBegCheckNo <> "" Then
            sbSql.Append("And NoteNo >=@BegCheckNo ")
        End If
        If mstrEndCheckNo <> "" Then
            sbSql.Append("And NoteNo<=@EndCheckNo ")
        End If
        Return sbSql.ToString
    End Function
    ''' <summary>
    ''' Supplies the ID, date, supplier, bank and check-number parameters every time, whether or not
    ''' SetSQL used them. The due-date parameters are added only under the same non-empty tests
    ''' SetSQL uses, so they are present exactly when the SQL text names them.
    ''' </summary>
    Private Sub AddSelectCommand(ByVal cmd As SqlCommand)
        With cmd
            .Parameters.Add("@BegID", SqlDbType.VarChar)
            .Parameters.Add("@EndID", SqlDbType.VarChar)
            .Parameters.Add("@BegDate", SqlDbType.DateTime)
            .Parameters.Add("@EndDate", SqlDbType.DateTime)
            .Parameters.Add("@SupplierName", SqlDbType.NVarChar)
            .Parameters.Add("@BankID", SqlDbType.VarChar)
            .Parameters.Add("@BegCheckNo", SqlDbType.VarChar)
            .Parameters.Add("@EndCheckNo", SqlDbType.VarChar)
            .Parameters("@BegID").Value = mstrBegID
            .Parameters("@EndID").Value = mstrEndID
            .Parameters("@BegDate").Value = mstrBegDate
            .Parameters("@EndDate").Value = mstrEndDate
            ' Both sides are wrapped in %, so the name matches anywhere in SupplierAttribName:
            ' "Lee" finds "Lee Trading" and "Bailee Co".
            .Parameters("@SupplierName").Value = "%" & mstrSupplierName & "%"
            .Parameters("@BankID").Value = mstrBankID
            .Parameters("@BegCheckNo").Value = mstrBegCheckNo
            .Parameters("@EndCheckNo").Value = mstrEndCheckNo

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

    ''' <summary>
    ''' Gives each adapter insert, delete and update commands bound to one connection. It relies on
    ''' both adapters already existing, which CreateDataSet arranges before calling it.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim cmd As SqlCommand
        Dim sqlConnectForUpdate As New SqlConnection(ConnectionString)
        Dim sbSql As New System.Text.StringBuilder
        ' The connection is closed again at the end. When Update later finds it closed, the
        ' adapter opens and closes it around its own work.
        sqlConnectForUpdate.Open()
        With sbSql
            .Remove(0, .Length)
            ' VoucID and SupplierAttribName are read by the select but never written: VoucID is
            ' left out here and SupplierAttribName comes from the Supplier join.
            .Append("INSERT INTO AccountPayableMaster(PaymentID, PayDate, SupplierID, PayCash, ")
            .Append("PayCheck, NoteNo, DueDate, BankID, AccountNo, Discount, Remittance, Prepaid, ")
            .Append("Others, PayAmount, TotalBalance,PrepaidType,Notes) ")
            .Append("VALUES (@PaymentID, @PayDate, @SupplierID, @PayCash, @PayCheck, @NoteNo, ")
            .Append("@DueDate, @BankID, @AccountNo, @Discount, @Remittance, @Prepaid, @Others, @PayAmount, ")
            .Append("@TotalBalance,@PrepaidType,@Notes); ")
        End With
        cmd = New SqlCommand(sbSql.ToString, sqlConnectForUpdate)
        AddMasterParameters(cmd)
        sdaPayableMaster.InsertCommand = cmd

        With sbSql
            .Remove(0, .Length)
            .Append("DELETE FROM AccountPayableMaster WHERE (PaymentID = @PaymentID)")
        End With
        cmd = New SqlCommand(sbSql.ToString, sqlConnectForUpdate)
        ' Only @PaymentID appears in the delete text; the other master parameters are added but go
        ' unused.
        AddMasterParameters(cmd)
        sdaPayableMaster.DeleteCommand = cmd

        With sbSql
            .Remove(0, .Length)
            .Append("UPDATE AccountPayableMaster ")
            .Append("SET PaymentID = @PaymentID, PayDate = @PayDate, SupplierID = @SupplierID, PayCash = @PayCash, ")
            .Append("PayCheck = @PayCheck, NoteNo = @NoteNo, DueDate = @DueDate, BankID = @BankID, ")
            .Append("AccountNo = @AccountNo, Discount = @Discount, Remittance = @Remittance, ")
            .Append("Prepaid = @Prepaid, Others = @Others, PayAmount = @PayAmount, TotalBalance = @TotalBalance ")
            .Append(",PrepaidType = @PrepaidType,Notes = @Notes ")
            .Append("WHERE (PaymentID = @oldPaymentID) ")
        End With
        cmd = New SqlCommand(sbSql.ToString, sqlConnectForUpdate)
        AddMasterParameters(cmd)
        cmd.Parameters.Add("@oldPaymentID", SqlDbType.VarChar, 10, "PaymentID")


        ' The WHERE clause uses the row's original PaymentID, so an edit that changes PaymentID
        ' still finds the stored row while SET writes the new value.
        cmd.Parameters("@oldPaymentID").SourceVersion = DataRowVersion.Original

        sdaPayableMaster.UpdateCommand = cmd

        With sbSql
            .Remove(0, .Length)
            .Append("INSERT INTO AccountPayableDetail(PaymentID, PurchaseID, Balance) ")
            .Append("VALUES (@PaymentID, @PurchaseID, @Balance); ")
            ' The follow-up SELECT returns the inserted row, and the adapter copies its values
            ' back into the DataRow after the insert.
            .Append("SELECT PaymentID, PurchaseID, Balance ")
            .Append("FROM AccountPayableDetail ")
            .Append("WHERE (PaymentID = @PaymentID) AND (PurchaseID = @PurchaseID)")
        End With
        cmd = New SqlCommand(sbSql.ToString, sqlConnectForUpdate)
        AddDetailParameters(cmd)
        sdaPayableDetail.InsertCommand = cmd

        With sbSql
            .Remove(0, .Length)
            .Append("DELETE FROM AccountPayableDetail ")
            .Append("WHERE (PaymentID=@PaymentID And PurchaseID=@PurchaseID)")
        End With
        cmd = New SqlCommand(sbSql.ToString, sqlConnectForUpdate)
        AddDetailParameters(cmd)
        sdaPayableDetail.DeleteCommand = cmd

        With sbSql
            .Remove(0, .Length)
            .Append("UPDATE AccountPayableDetail SET ")
            .Append("PaymentID = @PaymentID, PurchaseID = @PurchaseID, Balance = @Balance ")
            .Append("WHERE (PaymentID = @oldPaymentID) AND (PurchaseID = @oldPurchaseID)")
        End With
        cmd = New SqlCommand(sbSql.ToString, sqlConnectForUpdate)
        AddDetailParameters(cmd)

        ' Both keys of a detail row can change, so the row is located by the original PaymentID
        ' and PurchaseID values.
        cmd.Parameters.Add("@oldPaymentID", SqlDbType.VarChar, 10, "PaymentID").SourceVersion = DataRowVersion.Original

        cmd.Parameters.Add("@oldPurchaseID", SqlDbType.VarChar, 10, "PurchaseID").SourceVersion = DataRowVersion.Original

        sdaPayableDetail.UpdateCommand = cmd
        sqlConnectForUpdate.Close()
    End Sub

    ''' <summary>
    ''' Each parameter names a source column, so the adapter fills it from the same-named column of
    ''' the row being saved, using the current version unless a command sets otherwise.
    ''' </summary>
    Private Sub AddMasterParameters(ByVal cmd As SqlCommand)
        With cmd.Parameters
            .Add("@PaymentID", SqlDbType.VarChar, 10, "PaymentID")
            .Add("@PayDate", SqlDbType.DateTime, 10, "PayDate")
            .Add("@SupplierID", SqlDbType.VarChar, 8, "SupplierID")
            .Add("@PayCash", SqlDbType.Decimal, 9, "PayCash")
            .Add("@PayCheck", SqlDbType.Decimal, 9, "PayCheck")
            .Add("@NoteNo", SqlDbType.VarChar, 10, "NoteNo")
            .Add("@DueDate", SqlDbType.DateTime, 10, "DueDate")
            .Add("@BankID", SqlDbType.VarChar, 8, "BankID")
            .Add("@AccountNo", SqlDbType.VarChar, 10, "AccountNo")
            .Add("@Discount", SqlDbType.Decimal, 9, "Discount")
            .Add("@Remittance", SqlDbType.Decimal, 9, "Remittance")
            .Add("@Prepaid", SqlDbType.Decimal, 9, "Prepaid")
            .Add("@Others", SqlDbType.Decimal, 9, "Others")
            .Add("@PayAmount", SqlDbType.Decimal, 9, "PayAmount")
            .Add("@TotalBalance", SqlDbType.Decimal, 9, "TotalBalance")
            .Add("@PrepaidType", SqlDbType.VarChar, 1, "PrepaidType")
            .Add("@Notes", SqlDbType.VarChar, 100, "Notes")
        End With
    End Sub

    Private Sub AddDetailParameters(ByVal cmd As SqlCommand)
        With cmd.Parameters
            .Add("@PaymentID", SqlDbType.VarChar, 10, "PaymentID")
            .Add("@PurchaseID", SqlDbType.VarChar, 10, "PurchaseID")
            .Add("@Balance", SqlDbType.Decimal, 9, "Balance")
        End With
    End Sub

    ''' <summary>
    ''' Proposes the next PaymentID for a prefix. An empty argument becomes today's date through
    ''' Utility.AutoDateToString, and a date string is converted the same way; any other text is
    ''' used as given. The result is the prefix plus "01", unless an existing ID starts with the
    ''' prefix, in which case the highest such ID is passed to AutoIncreseNo. For example, "AP" with
    ''' no IDs starting with "AP" gives "AP01".
    ''' </summary>
    Public Function AddPaymentID(ByVal strCriterial As String) As String
        Dim sqlConnect As SqlConnection
        Dim cmd As SqlCommand
        Dim iLen As Integer
        Dim objUtility As Utility
        Dim strCutID As String = ""
        Dim sbSql As New System.Text.StringBuilder
        objUtility = New Utility()

        If strCriterial = "" Then
            strCriterial = objUtility.AutoDateToString(Today)
        ElseIf IsDate(strCriterial) = True Then
            strCriterial = objUtility.AutoDateToString(CDate(strCriterial))
        End If
        strCutID = strCriterial & "01"
        iLen = Len(strCriterial)

        ' Any exception here is ignored, and the method returns whatever strCutID held at that
        ' point.
        Try
            sqlConnect = New SqlConnection(ConnectionString)
            sqlConnect.Open()
            With sbSql
                .Remove(0, .Length)
                .Append("SELECT Max(PaymentID) As MaxID FROM AccountPayableMaster ")
                If strCriterial <> "" Then
                    ' LEFT takes as many characters as the prefix has, so with a prefix of length
                    ' 2 only IDs whose first two characters equal it are compared.
                    .Append("WHERE LEFT(PaymentID," & iLen.ToString & ") = @Criterial ")
                End If
            End With
            cmd = New SqlCommand(sbSql.ToString, sqlConnect)
            If strCriterial <> "" Then
                cmd.Parameters.Add("@Criterial", SqlDbType.VarChar).Value = strCriterial
            End If
            Dim dtrMaxID As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If dtrMaxID.Read Then
                ' MAX over no matching rows returns NULL, which leaves the default prefix plus
                ' "01" in place.
                If Not TypeOf dtrMaxID.Item("MaxID") Is DBNull Then
                    strCutID = dtrMaxID.GetString(0)

                    objUtility = New Utility()
                    strCutID = objUtility.AutoIncreseNo(strCutID)
                End If
            End If

            dtrMaxID.Close()
            sqlConnect.Close()

        Catch ex As Exception

        End Try

        Return strCutID
    End Function

    ''' <summary>
    ''' Returns True only when sp_INVCheckPaymentID returns 0 for the ID. An empty result gives
    ''' Nothing, which CInt turns into 0, so that also counts as True.
    ''' </summary>
    Public Function CheckPaymentID(ByVal CurrentID As String) As Boolean
        Dim intResult As Integer
        Dim sqlConnectForUpdate As New SqlConnection(ConnectionString)
        Dim cmdAccountPayable As New SqlCommand("sp_INVCheckPaymentID", sqlConnectForUpdate)
        sqlConnectForUpdate.Open()
        cmdAccountPayable.CommandType = CommandType.StoredProcedure
        cmdAccountPayable.Parameters.Add("@PaymentID", SqlDbType.VarChar, 10)
        cmdAccountPayable.Parameters("@PaymentID").Value = CurrentID
        intResult = CInt(cmdAccountPayable.ExecuteScalar())
        sqlConnectForUpdate.Close()

        Return intResult = 0
    End Function

    ''' <summary>
    ''' Adding sends every pending change through UpdateDataSet, and any exception becomes a
    ''' recorded message and a False result.
    ''' </summary>
    Protected Overrides Function RunAddData(ByRef inDS As System.Data.DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Detail changes are saved before master changes, so detail rows are removed before the master
    ''' rows they belong to. Each Update call sends every kind of pending change in its table, not
    ''' only deletions.
    ''' </summary>
    Protected Overrides Function RunDeleteData(ByRef inDS As System.Data.DataSet) As Boolean

        Try
            Dim dtChanges As DataTable

            dtChanges = inDS.Tables(DetailTableName).GetChanges
            If Not dtChanges Is Nothing Then
                sdaPayableDetail.Update(inDS, DetailTableName)
            End If

            dtChanges = inDS.Tables(MasterTableName).GetChanges
            If Not dtChanges Is Nothing Then
                sdaPayableMaster.Update(inDS, MasterTableName)
            End If
        Catch SqlEx As SqlClient.SqlException
            SetErrorMsg(SqlEx.Message, SqlEx.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Sends only modified rows, master first. GetChanges returns copies, so the rows in inDS
    ''' itself keep their modified state after this call.
    ''' </summary>
    Protected Overrides Function RunModifyData(ByRef inDS As System.Data.DataSet) As Boolean
        Try
            Dim dtChanges As DataTable
            dtChanges = inDS.Tables(MasterTableName).GetChanges(DataRowState.Modified)
            If Not dtChanges Is Nothing Then
                sdaPayableMaster.Update(dtChanges)
            End If

            dtChanges = inDS.Tables(DetailTableName).GetChanges(DataRowState.Modified)
            If Not dtChanges Is Nothing Then
                sdaPayableDetail.Update(dtChanges)
            End If
        Catch SqlEx As SqlClient.SqlException
            SetErrorMsg(SqlEx.Message, SqlEx.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Saves every pending change in the master table only. It returns True only when at least one
    ''' row was affected; an error is recorded and gives False.
    ''' </summary>
    Public Function UpdateMaster(ByRef inDS As DataSet) As Boolean
        Dim intRecordsAffected As Integer
        Dim blnReturn As Boolean = False
        Try
            Dim dtChanges As DataTable
            dtChanges = inDS.Tables(MasterTableName)
            If Not dtChanges Is Nothing Then
                intRecordsAffected = sdaPayableMaster.Update(dtChanges)
            End If
            If intRecordsAffected > 0 Then
                blnReturn = True
            Else
                blnReturn = False
            End If

        Catch SqlEx As SqlClient.SqlException
            SetErrorMsg(SqlEx.Message, SqlEx.Number)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
        Return blnReturn

    End Function

    ''' <summary>
    ''' Saves master changes before detail changes, so new master rows exist before detail rows that
    ''' reference their PaymentID.
    ''' </summary>
    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        Dim objErrChk As ErrorCatch
        Dim blnResult As Boolean
        Dim dtChanges As DataTable
        ' Leaving here returns the Boolean default, False.
        If inDS Is Nothing Then Exit Function
        objErrChk = New ErrorCatch()
        blnResult = False
        Try
            ' Builds the adapters on demand. This runs the select queries with the current filter
            ' values and discards the DataSet they fill.
            If sdaPayableMaster Is Nothing Or sdaPayableDetail Is Nothing Then
                CreateDataSet()
            End If

            dtChanges = inDS.Tables(MasterTableName).GetChanges

            If Not dtChanges Is Nothing Then
                sdaPayableMaster.Update(inDS, MasterTableName)
            End If

            dtChanges = inDS.Tables(DetailTableName).GetChanges

            If Not dtChanges Is Nothing Then
                sdaPayableDetail.Update(inDS, DetailTableName)
            End If
            blnResult = True
        Catch SqlEx As SqlClient.SqlException
            ' The SQL error number and message go through ErrorCatch.ShowErrorMsgBox, and its
            ' result is what gets recorded.
            SetErrorMsg(objErrChk.ShowErrorMsgBox(SqlEx.Number, SqlEx.Message))
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
        Return blnResult
    End Function

End Class
'Class : Select PurchaseID
Public Class SelectPurchaseID
    Inherits DataObject
    Private strSupplierID As String = ""
    Public WriteOnly Property SupplierID() As String
        Set(ByVal Value As String)
            strSupplierID = Value
        End Set
    End Property
    ''' <summary>
    ''' Fills a PurchaseMaster table with the given supplier's purchases where AccountPayable and
    ''' Paid differ, oldest PurchaseDate first and then by PurchaseID. With no SupplierID set, the
    ''' parameter is empty, and only rows with an empty SupplierID can match.
    ''' </summary>
    Public Function CreateDataSet() As DataSet
        Dim inDS As DataSet = New DataSet()
        Dim sbSql As StringBuilder = New StringBuilder()

        sbSql.Remove(0, sbSql.Length)
        sbSql.Append("SELECT PurchaseID , PurchaseDate, PurchaseProperty, AccountPayable , Paid , LimitDate ")
        sbSql.Append("FROM PurchaseMaster ")
        sbSql.Append("WHERE SupplierID = @SupplierID ")
        sbSql.Append("AND (AccountPayable <> Paid) ")
        sbSql.Append("Order by PurchaseDate,PurchaseID ")
        Dim sdaPayableMaster As SqlDataAdapter = New SqlDataAdapter(sbSql.ToString, ConnectionString)

        sdaPayableMaster.SelectCommand.Parameters.Add("@SupplierID", SqlDbType.VarChar, 8, "SupplierID")
        sdaPayableMaster.SelectCommand.Parameters("@SupplierID").Value = strSupplierID
        sdaPayableMaster.Fill(inDS, "PurchaseMaster")

        Return inDS
    End Function
End Class
