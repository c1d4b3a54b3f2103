' Loads inventory adjustment headers and lines from SQL Server into a typed dataset, filtered by
' adjustment number and date ranges set through write-only properties, and writes edits back
' through data adapters. CreateDataSet must run before the update methods, because it creates the
' two adapters, and SetSqlCommand then gives them insert, update and delete commands. The other
' public methods build new adjustment numbers, copy product quantities from a cost report into new
' adjustment lines through stored procedures, and turn quantity differences into a purchase record
' with numbered lines. The filter fields are shared state: the same values feed both SELECT
' statements and the report call.
Imports System.Text
Imports SBPDAL
Imports System.Data.SqlClient
Public Class AdjustOrder
    Inherits SBPDAL.DALBase
#Region " Functions"

#Region " Private Data"
    ''' <summary>
    ''' Created by CreateDataSet and reused by UpdateMaster, RunDeleteData and UpdateDataSet; stays
    ''' Nothing until CreateDataSet runs.
    ''' </summary>
    Private sdaAdjustMaster As SqlDataAdapter
    Private sdaAdjustDetail As SqlDataAdapter

    Private Const MasterTableName As String = "AdjustMaster"
    Private Const DetailTableName As String = "AdjustDetail"

    ''' <summary>
    ''' Defaults span every number: the empty lower bound and a Chr(255) upper bound leave AdjustNo
    ''' unfiltered until the properties are set.
    ''' </summary>
    Private mStrBegID As String = ""
    Private mStrEndID As String = Chr(255)
    ''' <summary>
    ''' Default date window, used by the SELECTs when BegDate or EndDate is never assigned.
    ''' </summary>
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "2070/12/31"
    Private mStrBegProductID As String = ""
    Private mStrEndProductID As String = Chr(255)
#End Region

#Region " Property"
    Public WriteOnly Property BegProductID() As String
        Set(ByVal Value As String)
            mStrBegProductID = Value
        End Set
    End Property

    Public WriteOnly Property EndProductID() As String
        Set(ByVal Value As String)
            ' Appending Chr(255) turns the bound into a prefix match: with "P5" the bound becomes
            ' "P5"+Chr(255), so "P512" still passes a <= test where that character sorts after the
            ' ID characters.
            mStrEndProductID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mStrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Same prefix-bound rule as EndProductID, here applied to AdjustNo in both SELECT
            ' statements.
            mStrEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            ' Input that is not a date falls back to "1911/1/1", so the lower bound is never left
            ' holding unparseable text.
            mstrBegDate = IIf(IsDate(Value), Value, "1911/1/1").ToString
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            ' Input that is not a date falls back to "9999/12/31", which is later than the field's
            ' own default of "2070/12/31".
            mstrEndDate = IIf(IsDate(Value), Value, "9999/12/31").ToString
            mstrEndDate = Format(mstrEndDate, "Short Date")
        End Set
    End Property
#End Region

#Region " Public methods"
    ''' <summary>
    ''' Fills the master and detail tables with the same ID and date filters, so each detail row
    ''' belongs to a master row in the set. It then links them with a relation and prepares the
    ''' write commands, so later Update calls have adapters to use.
    ''' </summary>
    Public Overrides Function CreateDataSet() As DataSet
        Dim dsResult As New dsAdjustOrder
        Dim sb As New System.Text.StringBuilder

        ' One date clause string is shared by both queries; it names AdjustDate without a table
        ' prefix, so only AdjustMaster must supply that column in the join.
        Dim strDateCriterial As String = SetSQL()

        sb.Remove(0, sb.Length)
        sb.Append("SELECT AdjustNo, CONVERT(varchar,AdjustDate,111) AS AdjustDate, Notes FROM AdjustMaster ")
        sb.Append("WHERE AdjustNo>=@BegID And AdjustNo<=@EndID ")
        sb.Append(strDateCriterial)
        sb.Append("ORDER BY AdjustNo;")
        sdaAdjustMaster = New SqlClient.SqlDataAdapter(sb.ToString, ConnectionString)
        ' Each adapter's SelectCommand gets its own parameter objects, since an SqlParameter can
        ' sit in only one command's collection.
        AddSelectCommand_parm(sdaAdjustMaster.SelectCommand)
        sdaAdjustMaster.Fill(dsResult, MasterTableName)

        sb.Remove(0, sb.Length)
        sb.Append("SELECT AdjustDetail.AdjustNo, AdjustDetail.ProductID, ProductName , FinalQTY, AdjustQTY, AdjustDetail.Notes ")
        sb.Append("FROM AdjustDetail INNER JOIN AdjustMaster ON  AdjustDetail.AdjustNo = AdjustMaster.AdjustNo ")
        sb.Append("INNER JOIN Product ON AdjustDetail.ProductID = Product.ProductID ")
        sb.Append("WHERE AdjustMaster.AdjustNo>=@BegID And AdjustMaster.AdjustNo<=@EndID ")
        sb.Append(strDateCriterial)
        sb.Append("ORDER BY AdjustDetail.AdjustNo;")
        sdaAdjustDetail = New SqlClient.SqlDataAdapter(sb.ToString, ConnectionString)
        AddSelectCommand_parm(sdaAdjustDetail.SelectCommand)
        sdaAdjustDetail.Fill(dsResult, DetailTableName)

        Dim tbAdjustMaster As DataTable = dsResult.Tables(MasterTableName)
        Dim tbAdjustDetail As DataTable = dsResult.Tables(DetailTableName)

        Dim parentColumnName As String = "AdjustNo"
        Dim ChildColumnName As String = "AdjustOrder"
        ' The relation is added only after both Fill calls, so both tables already exist and hold
        ' rows when it is built.
        Dim rel As DataRelation = CreateDataRelation(tbAdjustMaster, tbAdjustDetail, parentColumnName, ChildColumnName)
        dsResult.Relations.Add(rel)
        ' Runs the detail query a third time, into a table named "AdjustMaster.AdjustOrder".
        sdaAdjustDetail.Fill(dsResult, "AdjustMaster.AdjustOrder")
        ' Must follow the fills, because SetSqlCommand assigns commands to the adapters created
        ' above.
        SetSqlCommand()

        Return dsResult
    End Function

    ''' <summary>
    ''' Returns the AND clauses that are added after the AdjustNo range. A clause is left out only
    ''' when its field is empty. The setters replace non-date input with a fixed date, so both
    ''' clauses are normally present.
    ''' </summary>
    Private Function SetSQL() As String
        Dim sb As New System.Text.StringBuilder

        sb.Remove(0, sb.Length)
        If mstrBegDate <> "" Then
            sb.Append("And AdjustDate>=@BegDate ")
        End If

        If mstrEndDate <> "" Then
            sb.Append("And AdjustDate<=@EndDate ")
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Binds all four filter fields, even when SetSQL left out a date clause; a parameter the SQL
    ''' text does not use is simply ignored.
    ''' </summary>
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlCommand)
        With cmd
            .Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@BegID", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 10)

            .Parameters("@BegDate").Value = mstrBegDate
            .Parameters("@EndDate").Value = mstrEndDate
            .Parameters("@BegID").Value = mStrBegID
            .Parameters("@EndID").Value = mStrEndID
        End With
    End Sub

    ''' <summary>
    ''' Opens a connection only to build the commands and closes it at the end. A DataAdapter opens
    ''' and closes a closed connection itself during Update, so the stored commands still work
    ''' afterwards.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim sb As New System.Text.StringBuilder
        Dim cmd As SqlCommand
        Dim cn As New SqlClient.SqlConnection(Me.ConnectionString)

        cn.Open()

        sb.Remove(0, sb.Length)
        sb.Append("INSERT INTO AdjustMaster(AdjustNo, AdjustDate, Notes) ")
        sb.Append("VALUES (@AdjustNo, @AdjustDate, @Notes) ")
        cmd = New SqlCommand(sb.ToString, cn)
        ' SetCmd maps @AdjustNo, @AdjustDate and @Notes to the DataRow columns of the same names,
        ' so the adapter fills them from each changed row.
        Call SetCmd(cmd)
        sdaAdjustMaster.InsertCommand = cmd

        sb.Remove(0, sb.Length)
        sb.Append("DELETE FROM AdjustMaster WHERE (AdjustNo = @AdjustNo) ")
        cmd = New SqlCommand(sb.ToString, cn)
        Call SetCmd(cmd)
        sdaAdjustMaster.DeleteCommand = cmd

        sb.Remove(0, sb.Length)
        sb.Append("UPDATE AdjustMaster SET AdjustDate = @AdjustDate, Notes = @Notes WHERE (AdjustNo = @AdjustNo) ")
        cmd = New SqlCommand(sb.ToString, cn)
        Call SetCmd(cmd)
        sdaAdjustMaster.UpdateCommand = cmd

        sb.Remove(0, sb.Length)
        ' Detail rows are keyed by the pair AdjustNo + ProductID, and both parameters read
        ' DataRowVersion.Original, so a row whose key was edited is still found under its old
        ' values.
        sb.Append("DELETE FROM AdjustDetail WHERE (AdjustNo = @Original_AdjustNo) AND (ProductID = @Original_ProductID) ")
        cmd = New SqlCommand(sb.ToString, cn)
        cmd.Parameters.Add(New SqlClient.SqlParameter("@Original_AdjustNo", SqlDbType.VarChar, 10, ParameterDirection.Input, False, (CType(0, Byte)), (CType(0, Byte)), "AdjustNo", DataRowVersion.Original, Nothing))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@Original_ProductID", SqlDbType.VarChar, 20, ParameterDirection.Input, False, (CType(0, Byte)), (CType(0, Byte)), "ProductID", DataRowVersion.Original, Nothing))
        sdaAdjustDetail.DeleteCommand = cmd

        sb.Remove(0, sb.Length)
        ' No detail InsertCommand is set, so adding a new detail row through the adapter fails;
        ' new lines come from InsertAdjustData instead.
        sb.Append("UPDATE AdjustDetail SET  FinalQTY = @FinalQTY, AdjustQTY = @AdjustQTY, Notes = @Notes ")
        sb.Append("WHERE (AdjustNo = @Original_AdjustNo) AND (ProductID = @Original_ProductID) ")
        cmd = New SqlCommand(sb.ToString, cn)
        cmd.Parameters.Add(New SqlClient.SqlParameter("@FinalQTY", SqlDbType.Decimal, 13, "FinalQTY"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@AdjustQTY", SqlDbType.Decimal, 13, "AdjustQTY"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@Notes", SqlDbType.VarChar, 50, "Notes"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@Original_AdjustNo", SqlDbType.VarChar, 10, ParameterDirection.Input, False, (CType(0, Byte)), (CType(0, Byte)), "AdjustNo", DataRowVersion.Original, Nothing))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@Original_ProductID", SqlDbType.VarChar, 20, ParameterDirection.Input, False, (CType(0, Byte)), (CType(0, Byte)), "ProductID", DataRowVersion.Original, Nothing))
        sdaAdjustDetail.UpdateCommand = cmd

        cn.Close()
    End Sub

    Private Sub SetCmd(ByRef cmd As SqlCommand)
        cmd.Parameters.Add(New SqlClient.SqlParameter("@AdjustNo", SqlDbType.VarChar, 10, "AdjustNo"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@AdjustDate", SqlDbType.DateTime, 10, "AdjustDate"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@Notes", SqlDbType.VarChar, 50, "Notes"))
    End Sub

    ''' <summary>
    ''' Returns True when the stored procedure reports at least one affected row; the date goes
    ''' through as a string and is converted on the server.
    ''' </summary>
    Public Function InsertAdjustMaster(ByVal AdjustNo As String, ByVal AdjustDate As String) As Boolean
        Dim dbcnSQL As New SqlConnection(Me.ConnectionString)
        Dim dbcmSQL As New SqlCommand("sp_InsertAdjustMaster", dbcnSQL)
        Dim FlagSuccessInsert As Boolean = False

        dbcnSQL.Open()
        With dbcmSQL
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add("@AdjustNo", AdjustNo)
            .Parameters.Add("@AdjustDate", AdjustDate)
            FlagSuccessInsert = .ExecuteNonQuery >= 1
        End With
        dbcnSQL.Close()

        Return FlagSuccessInsert
    End Function

    ''' <summary>
    ''' Runs report "AD100" on the CSReport object, using the product range and end date from this
    ''' object, and inserts one adjustment line per row of its CostData table. A row's QTY is
    ''' recorded as FinalQTY. A failed insert is swallowed and the loop moves on to the next row.
    ''' </summary>
    Public Function InsertAdjustData(ByVal AdjustNo As String) As Boolean
        Dim dbcnSQL As New SqlConnection(Me.ConnectionString)
        Dim dbcmSQL As New SqlCommand("sp_InsertAdjustData", dbcnSQL)
        Dim FlagSuccessInsert As Boolean = False
        Dim objReport As New CSReport
        Dim ds As New DataSet
        Dim dv As DataView
        Dim intCount As Integer
        Dim FlagSuccess As Boolean = False

        With objReport
            .BegID = mStrBegProductID
            .EndID = mStrEndProductID
            .EndDate = mstrEndDate
        End With
        ds = objReport.CreateDataset("AD100")
        dv = ds.Tables("CostData").DefaultView

        dbcnSQL.Open()
        ' With no report rows the loop body never runs and the method returns False.
        For intCount = 0 To dv.Count - 1 Step 1
            dbcmSQL.Parameters.Clear()
            dbcmSQL.CommandType = CommandType.StoredProcedure
            dbcmSQL.Parameters.Add("@AdjustNo", AdjustNo)
            dbcmSQL.Parameters.Add("@ProductID", dv(intCount).Item("ProductID"))
            dbcmSQL.Parameters.Add("@FinalQTY", dv(intCount).Item("QTY"))
            Try
                FlagSuccessInsert = dbcmSQL.ExecuteNonQuery >= 1
            Catch ex As Exception
            End Try
            ' Latches to True once any insert succeeds; later rows cannot reset it.
            FlagSuccess = IIf(FlagSuccessInsert, True, FlagSuccess)
        Next
        dbcnSQL.Close()

        Return FlagSuccess
    End Function

    ''' <summary>
    ''' Builds the next adjustment number for a prefix: an empty prefix becomes today's date and a
    ''' date string is converted by AutoDateToString, while any other text is used as given. Without
    ''' a match the result is prefix &amp; "01"; otherwise AutoIncreseNo steps the highest existing
    ''' number. Any error is swallowed and the prefix &amp; "01" default is returned.
    ''' </summary>
    Public Function AddAdjustNo(ByVal strCriterial As String) As String
        Dim strMaxAdjustNo As String = ""
        Dim util As New Utility
        Dim cmdSQL As SqlCommand
        Dim cnSQL As SqlConnection
        Dim intCriterialLen As Integer
        Dim strSQL As String
        Dim drReader As SqlDataReader

        If strCriterial = "" Then
            strCriterial = util.AutoDateToString(Today())
        ElseIf IsDate(strCriterial) Then
            strCriterial = util.AutoDateToString(strCriterial)
        End If
        strMaxAdjustNo = strCriterial & "01"
        intCriterialLen = Len(strCriterial)

        Try
            cnSQL = New SqlClient.SqlConnection(ConnectionString)
            cnSQL.Open()
            strSQL = ""
            strSQL = strSQL & "SELECT Max(AdjustNo) As MaxID FROM AdjustMaster "
            If strCriterial <> "" Then
                ' Only the prefix length goes into the SQL text as a number; the prefix value
                ' itself is passed as a parameter.
                strSQL = strSQL & _
                        "WHERE LEFT(AdjustNo," & intCriterialLen.ToString & ") = @Criterial "
            End If
            cmdSQL = New SqlCommand(strSQL, cnSQL)
            If strCriterial <> "" Then
                cmdSQL.Parameters.AddWithValue("@Criterial", strCriterial)
            End If
            drReader = cmdSQL.ExecuteReader(CommandBehavior.CloseConnection)
            If drReader.Read Then
                ' MAX over zero rows returns one NULL row, so this check keeps the "01" default
                ' when nothing matches the prefix.
                If Not TypeOf drReader.Item("MaxID") Is DBNull Then
                    strMaxAdjustNo = drReader.GetString(0)
                    Dim objUtil As New Utility
                    strMaxAdjustNo = objUtil.AutoIncreseNo(strMaxAdjustNo)
                End If
            End If
            drReader.Close()
            cnSQL.Close()

        Catch ex As Exception
            Dim Msg As String
            Msg = ex.Message
        End Try

        Return strMaxAdjustNo
    End Function

    ''' <summary>
    ''' Makes a purchase record from the lines of one adjustment whose AdjustQTY differs from
    ''' FinalQTY. It returns an error message, or "" when it succeeds or when no line differs.
    ''' PurchaseID is set by reference, but only when at least one line differs.
    ''' </summary>
    Public Function InsertInventory(ByVal AdjustNo As String, ByRef PurchaseID As String) As String
        Dim cnSQL As New SqlClient.SqlConnection(ConnectionString)
        Dim sdaPInventory As New SqlClient.SqlDataAdapter
        Dim ds As New DataSet
        Dim dv As DataView
        Dim objPurchase As New PurchaseOrder
        Dim FlagSuccessAddData As Boolean
        Dim StrErrMSG As String = ""

        Dim sb As New System.Text.StringBuilder
        sb.Remove(0, sb.Length)
        ' DiffQTY is AdjustQTY-FinalQTY: FinalQTY 10 and AdjustQTY 7 give -3, which is passed on
        ' as the purchase quantity.
        sb.Append("Select AdjustNo, AdjustDetail.ProductID,Unit, (AdjustQTY-FinalQTY) AS DiffQTY ")
        sb.Append("FROM AdjustDetail INNER JOIN Product ON AdjustDetail.ProductID = Product.ProductID ")
        sb.Append("Where (AdjustQTY-FinalQTY) <>0 ")
        sb.Append("And AdjustNo = @AdjustNo ")
        sdaPInventory = New SqlClient.SqlDataAdapter(sb.ToString, ConnectionString)
        sdaPInventory.SelectCommand.Parameters.AddWithValue("@AdjustNo", If(AdjustNo, ""))
        sdaPInventory.Fill(ds, DetailTableName)
        dv = ds.Tables(DetailTableName).DefaultView

        If dv.Count >= 1 Then
            ' A new purchase number is taken before the master insert runs, so it is returned even
            ' if that insert later fails.
            PurchaseID = objPurchase.AddPurchaseID("")
            Dim UserNo As String = SecUser.GetUserName
            Dim Quantity As Decimal = 0
            Dim cmdSQL As New SqlCommand("sp_AdjustAddNewMaster", cnSQL)

            With cmdSQL
                .CommandText = "sp_AdjustAddNewMaster"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@ID", PurchaseID)
                .Parameters.Add("@UserNo", UserNo)
                .Parameters.Add("@AdjustNo", AdjustNo)
                .Parameters.Add("@Date", Format(Today(), "Short Date"))
            End With

            Try
                Dim SeqCnt As Integer
                Dim FullSeq As Integer
                Dim ID As String
                Dim Unit As String

                FlagSuccessAddData = False
                cnSQL.Open()
                ' Detail lines are written only when the master procedure reports an affected row;
                ' otherwise the method returns "" with no lines written.
                If cmdSQL.ExecuteNonQuery >= 1 Then

                    For SeqCnt = 0 To dv.Count - 1 Step 1
                        ID = dv(SeqCnt).Item("ProductID")
                        Unit = dv(SeqCnt).Item("Unit").ToString
                        Quantity = dv(SeqCnt).Item("DiffQTY")

                        ' The same command object is reused: CommandText switches to the detail
                        ' procedure and the parameter list is rebuilt on every try.
                        cmdSQL.CommandText = "sp_AdjustAddNewDetail"

                        FlagSuccessAddData = False
                        ' Repeats the call until the procedure reports a row, taking a new SEQ
                        ' each time, so a line that hits an already used SEQ moves on to the next
                        ' one.
                        Do Until FlagSuccessAddData = True
                            ' Each try takes the next SEQ, so the lines get 1, 2, 3 and so on.
                            FullSeq += 1

                            cmdSQL.Parameters.Clear()
                            cmdSQL.Parameters.Add("@PurchaseID", PurchaseID)
                            cmdSQL.Parameters.Add("@SEQ", FullSeq)
                            cmdSQL.Parameters.Add("@ProductID", ID)
                            cmdSQL.Parameters.Add("@Unit", Unit)
                            cmdSQL.Parameters.Add("@PurchaseQuantity", Quantity)
                            cmdSQL.Parameters.Add("@UserNo", UserNo)
                            cmdSQL.Parameters.Add("@ModUser", UserNo)
                            FlagSuccessAddData = cmdSQL.ExecuteNonQuery >= 1
                        Loop
                    Next
                End If
                cnSQL.Close()
            Catch SQLExcept As SqlException
                StrErrMSG = SQLExcept.Message
            Catch ExceptErr As Exception
                StrErrMSG = ExceptErr.Message
            End Try
        End If

        Return StrErrMSG
    End Function

    ''' <summary>
    ''' Writes only the master table and needs the adapter from CreateDataSet. Without it the call
    ''' throws and the general handler returns False. It also returns False when the table is
    ''' missing or no row changed.
    ''' </summary>
    Public Function UpdateMaster(ByRef inDS As DataSet) As Boolean
        Dim rowCnt As Integer
        Dim dt As DataTable

        Try
            dt = inDS.Tables(MasterTableName)
            If Not dt Is Nothing Then
                rowCnt = sdaAdjustMaster.Update(dt)
            End If
            Return (rowCnt > 0)
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            Return (UpdateDataSet(inDS))
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes detail rows before master rows, so child lines are removed ahead of their parent
    ''' adjustment.
    ''' </summary>
    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then
                sdaAdjustDetail.Update(inDS, DetailTableName)
            End If

            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then
                sdaAdjustMaster.Update(inDS, MasterTableName)
            End If
        Catch SqlExcept As SqlException
            SetErrorMsg(SqlExcept.Message, SqlExcept.Number)
            Return False
        Catch ExceptErr As Exception
            SetErrorMsg(ExceptErr.Message)
            Return False
        End Try
        Return True
    End Function

    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Try
            Return (UpdateDataSet(inDS))
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A Nothing dataset exits with the Boolean default, False. Masters are written before details
    ''' so that new headers exist before their lines.
    ''' </summary>
    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        If inDS Is Nothing Then Exit Function

        Try
            ' Builds the adapters on demand from the current filter fields; the returned dataset
            ' is discarded and only the adapters are kept.
            If sdaAdjustMaster Is Nothing Or sdaAdjustDetail Is Nothing Then _
                Call CreateDataSet()

            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then
                sdaAdjustMaster.Update(inDS, MasterTableName)
            End If

            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then
                sdaAdjustDetail.Update(inDS, DetailTableName)
            End If

            Return True
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function
#End Region

#End Region
End Class
