' Reads, numbers and saves delivery orders, held in SQL Server as master rows with detail lines,
' on top of the shared data-access base class. Callers set the write-only filter properties and
' then call CreateDataSet. It builds one WHERE fragment in SetSQL, runs a master query and a
' detail query with the same parameters, relates the two tables on DeliveryID, and finally gives
' both adapters their delete, insert and update commands. The save methods share those two adapter
' fields, so CreateDataSet has to run before RunDeleteData, RunModifyData or UpdateMaster;
' UpdateDataSet calls it itself when either adapter is missing. AddDeliveryID and CheckDeliveryID
' help pick a new order number, and SelectDeliveryDetail reads one order's lines through a stored
' procedure.
Imports System.Data.SqlClient

Public Class DeliveryOrder
    Inherits SBPDAL.DALBase

    '資料庫連線字串
    Private strConnectionString As String = MyBase.ConnectionString

    ''' <summary>
    ''' Table names inside the returned DataSet; the adapters fill these names and the save methods
    ''' look them up, so a rename must change both sides.
    ''' </summary>
    Private Const MasterTableName As String = "DeliveryMaster"
    Private Const DetailTableName As String = "DeliveryDetail"

    ''' <summary>
    ''' Built by CreateDataSet and given write commands by SetSqlCommand; they stay Nothing until
    ''' then, which is why UpdateDataSet checks them.
    ''' </summary>
    Private sdaDeliveryMaster As SqlDataAdapter
    Private sdaDeliveryDetail As SqlDataAdapter

    '=================== Add Variable============
    Private mstrBegID As String = ""
    ''' <summary>
    ''' With "" as the start and Chr(255) as the end, an unset ID range admits every ID, as the date
    ''' defaults do for delivery dates.
    ''' </summary>
    Private mstrEndID As String = Chr(255)      '設定EndID的預設值
    ''' <summary>
    ''' These defaults are real dates, so the delivery-date conditions always bind a valid value
    ''' even when no date range is set.
    ''' </summary>
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "9999/12/31"
    Private mstrDeliveryProperty As String = ""
    Private mstrCustomerName As String = ""     '客戶名稱
    Private mstrBegInvNo As String = ""         '起始發票號碼
    Private mstrEndInvNo As String = ""         '結束發票號碼
    ''' <summary>
    ''' Empty until set, unlike the delivery dates, so SetSQL leaves the invoice-date conditions out
    ''' and AddSelectCommand_parm sends DBNull.
    ''' </summary>
    Private mstrBegInvDate As String = ""      '起始發票日期
    Private mstrEndInvDate As String = ""      '結束發票日期

    '=================== Add Property============

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            ' Stored as given; an empty start still sorts before every ID.
            mstrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) is appended so the bound lies after longer IDs that begin with the given
            ' value, e.g. "A05" becomes "A05" & Chr(255) and still covers "A0512" where Chr(255)
            ' sorts above the other characters.
            mstrEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            ' Input that IsDate rejects, including an empty string, falls back to the earliest
            ' default, so the lower bound is never dropped; the result is then put in Short Date
            ' form.
            mstrBegDate = If(IsDate(Value), Value, "1911/1/1")
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            ' Same as BegDate but falls back to the latest default, so a bad end date widens the
            ' range rather than emptying it.
            mstrEndDate = If(IsDate(Value), Value, "9999/12/31")
            mstrEndDate = Format(mstrEndDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property DeliveryProperty() As String
        Set(ByVal Value As String)
            ' One code letter, matching the VarChar(1) @DeliveryProperty parameter; empty removes
            ' the condition.
            mstrDeliveryProperty = Value
        End Set
    End Property

    Public WriteOnly Property CustomerName() As String
        Set(ByVal Value As String)
            ' Matched as a substring, since AddSelectCommand_parm wraps it in %...%.
            mstrCustomerName = Value
        End Set
    End Property

    Public WriteOnly Property BegInvNo() As String
        Set(ByVal Value As String)
            ' Compared as text, so invoice numbers order by character, e.g. "10" sorts before "9".
            mstrBegInvNo = Value
        End Set
    End Property

    Public WriteOnly Property EndInvNo() As String
        Set(ByVal Value As String)
            mstrEndInvNo = Value
        End Set
    End Property

    Public WriteOnly Property BegInvDate() As String
        Set(ByVal Value As String)
            ' A non-date value still activates the condition, bounded by the earliest default.
            mstrBegInvDate = If(IsDate(Value), Value, "1911/1/1")
            mstrBegInvDate = Format(mstrBegInvDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property EndInvDate() As String
        Set(ByVal Value As String)
            ' Non-date input falls back to the latest default, as EndDate does.
            mstrEndInvDate = If(IsDate(Value), Value, "9999/12/31")
            mstrEndInvDate = Format(mstrEndInvDate, "Short Date")
        End Set
    End Property

    ''' <summary>
    ''' Returns the DataSet even on failure: SQL and other errors are recorded with SetErrorMsg, and
    ''' the caller gets whatever tables were filled before the error.
    ''' </summary>
    Public Overrides Function CreateDataSet() As System.Data.DataSet
        Dim myDS As New DataSet
        Dim strSQL As New Text.StringBuilder
        Dim strWhere As String

        ' Built once and appended to both queries, so detail lines are filtered by the same master
        ' conditions as the master rows.
        strWhere = SetSQL()
        Try
            strSQL.Remove(0, strSQL.Length)
            strSQL.Append("SELECT DeliveryMaster.DeliveryID, ")
            strSQL.Append("CONVERT (varchar,DeliveryMaster.DeliveryDate,111) AS DeliveryDate ,")
            strSQL.Append(" DeliveryMaster.CustomerID, DeliveryMaster.SalesManID, DeliveryMaster.DeliveryProperty, ")
            strSQL.Append("DeliveryMaster.DeliveryAddress, DeliveryMaster.InvoiceNo, ")
            strSQL.Append("CONVERT (varchar ,DeliveryMaster.InvoiceDate,111) AS InvoiceDate, ")
            strSQL.Append("DeliveryMaster.CustomerOrderNo, DeliveryMaster.SubTotal, DeliveryMaster.ValueAddTax, ")
            strSQL.Append("DeliveryMaster.Amount, DeliveryMaster.AccountReceivable, DeliveryMaster.Received,")
            strSQL.Append("CONVERT(varchar, DeliveryMaster.LimitDate,111) AS LimitDate, ")
            strSQL.Append("DeliveryMaster.VoucID, DeliveryMaster.TaxType, DeliveryMaster.UserNo, DeliveryMaster.ModUser, ")
            strSQL.Append("DeliveryMaster.Notes,")
            strSQL.Append("Customer.CustomerAttribName,SalesMan.ChineseName,Customer.DeliveryAddress AS CDAddress,")
            strSQL.Append("CustomerOrderNo, InvType ")

            strSQL.Append("FROM DeliveryMaster ")
            strSQL.Append("LEFT OUTER JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID ")
            strSQL.Append("LEFT OUTER JOIN SalesMan ON DeliveryMaster.SalesManID = SalesMan.SalesManID  ")
            ' The ID range is always applied; SetSQL's fragment begins with "And", so it must
            ' follow this WHERE.
            strSQL.Append("WHERE DeliveryMaster.DeliveryID >=@BegID And DeliveryMaster.DeliveryID<=@EndID ")
            strSQL.Append(strWhere)
            strSQL.Append("Order by DeliveryDate,DeliveryMaster.DeliveryID ")

            sdaDeliveryMaster = New SqlDataAdapter(strSQL.ToString, strConnectionString)
            AddSelectCommand_parm(sdaDeliveryMaster.SelectCommand)
            ' Fill opens and closes its own connection from the connection string.
            sdaDeliveryMaster.Fill(myDS, MasterTableName)

            strSQL.Remove(0, strSQL.Length)
            strSQL.Append("SELECT Product.ProductName, Product.Price, ")
            strSQL.Append("Product.Unit, ")
            strSQL.Append("DeliveryDetail.DeliveryID, ")
            strSQL.Append("DeliveryDetail.SEQ, DeliveryDetail.ProductID, DeliveryDetail.SalesQuantity, ")
            strSQL.Append("DeliveryDetail.SalesUnitPrice, DeliveryDetail.SalesAmount,")
            strSQL.Append("DeliveryDetail.Notes,DeliveryDetail.UserNo, ")
            strSQL.Append("DeliveryDetail.ModUser ,")
            strSQL.Append("DiscountRate ")

            strSQL.Append("FROM DeliveryDetail ")
            ' The inner joins drop detail lines whose ProductID has no Product row; DeliveryMaster
            ' and Customer are joined only so the shared WHERE fragment, which names their
            ' columns, can run here.
            strSQL.Append("INNER JOIN Product ON DeliveryDetail.ProductID = Product.ProductID ")
            strSQL.Append("INNER JOIN DeliveryMaster ON DeliveryMaster.DeliveryID = DeliveryDetail.DeliveryID ")
            strSQL.Append("LEFT JOIN Customer ON  DeliveryMaster.CustomerID =Customer.CustomerID ")
            strSQL.Append("WHERE DeliveryMaster.DeliveryID >=@BegID And DeliveryMaster.DeliveryID<=@EndID ")
            strSQL.Append(strWhere)
            ' Ordered by order number, then SEQ, so the lines of one order stay together in
            ' sequence.
            strSQL.Append("Order by DeliveryDetail.DeliveryID, DeliveryDetail.SEQ ")

            sdaDeliveryDetail = New SqlDataAdapter(strSQL.ToString, strConnectionString)
            AddSelectCommand_parm(sdaDeliveryDetail.SelectCommand)
            sdaDeliveryDetail.Fill(myDS, DetailTableName)

            Dim R As DataRelation
            Dim MasterDT, DetailDT As DataTable
            MasterDT = myDS.Tables(MasterTableName)
            DetailDT = myDS.Tables(DetailTableName)

            ' Links each master row to its detail rows by DeliveryID; the relation is named
            ' DeliveryOrder.
            R = CreateDataRelation(MasterDT, DetailDT, _
                               "DeliveryID", "DeliveryOrder")
            myDS.Relations.Add(R)

            ' Runs the detail query again into a third table named "DeliveryMaster.DeliveryOrder",
            ' since Fill creates a table under any name it does not find.
            sdaDeliveryDetail.Fill(myDS, "DeliveryMaster.DeliveryOrder")
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
        Catch e As Exception
            SetErrorMsg(e.Message)
        End Try
        ' Runs after the Try, so write commands are attached after a successful fill and after a
        ' recorded error alike.
        SetSqlCommand()
        Return myDS
    End Function

    Private Function SetSQL() As String
        Dim strSQL As New System.Text.StringBuilder
        ' The date setters never store an empty string, so the delivery-date conditions are always
        ' part of the filter; the invoice-date ones apply once their range is set.
        If mstrBegDate <> "" Then
            strSQL.Append("And DeliveryMaster.DeliveryDate>=@BegDate ")
        End If

        If mstrEndDate <> "" Then
            strSQL.Append("And DeliveryMaster.DeliveryDate <=@EndDate ")
        End If

        ' For each text field below, an empty string means no condition.
        If mstrDeliveryProperty <> "" Then
            strSQL.Append("And DeliveryMaster.DeliveryProperty = @DeliveryProperty ")
        End If

        If mstrCustomerName <> "" Then
            strSQL.Append("And Customer.CustomerAttribName Like @CustomerName ")
        End If

        If mstrBegInvNo <> "" Then
            strSQL.Append("And DeliveryMaster.InvoiceNo>=@BegInvNo ")
        End If

        If mstrEndInvNo <> "" Then
            strSQL.Append("And DeliveryMaster.InvoiceNo<=@EndInvNo ")
        End If

        If mstrBegInvDate <> "" Then
            strSQL.Append("And DeliveryMaster.InvoiceDate>=@BegInvDate ")
        End If

        If mstrEndInvDate <> "" Then
            strSQL.Append("And DeliveryMaster.InvoiceDate<=@EndInvDate ")
        End If

        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Declares all ten parameters on every call, whatever SetSQL chose; parameters the text does
    ''' not use are sent but ignored, so the two lists need not match condition by condition.
    ''' </summary>
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlCommand)
        With cmd
            .Parameters.Add("@BegDate", SqlDbType.DateTime, 10)         '起始日期
            .Parameters.Add("@EndDate", SqlDbType.DateTime, 10)         '結束日期
            .Parameters.Add("@DeliveryProperty", SqlDbType.VarChar, 1)       '單據性質
            .Parameters.Add("@BegID", SqlDbType.VarChar, 10)          '起始單別
            .Parameters.Add("@EndID", SqlDbType.VarChar, 10)          '結束單別
            .Parameters.Add("@CustomerName", SqlDbType.NVarChar, 12)          '客戶名稱
            .Parameters.Add("@BegInvNo", SqlDbType.VarChar, 10)          '起始發票編號
            .Parameters.Add("@EndInvNo", SqlDbType.VarChar, 10)          '結束發票編號
            .Parameters.Add("@BegInvDate", SqlDbType.DateTime, 10)  '起始日期
            .Parameters.Add("@EndInvDate", SqlDbType.DateTime, 10) '結束發票日期

            .Parameters("@BegDate").Value = mstrBegDate           '設定起始日期
            .Parameters("@EndDate").Value = mstrEndDate           '設定結束日期
            .Parameters("@DeliveryProperty").Value = mstrDeliveryProperty '設定單據性質
            .Parameters("@BegID").Value = mstrBegID          '設定起始單別
            .Parameters("@EndID").Value = mstrEndID          '設定結束單別
            ' E.g. "Lee" becomes "%Lee%", matching any customer name that contains it; an empty
            ' name gives "%%", but that condition is then absent.
            .Parameters("@CustomerName").Value = "%" & mstrCustomerName & "%"          '設定客戶名稱"%....%"
            .Parameters("@BegInvNo").Value = mstrBegInvNo          '設定起始發票編號
            .Parameters("@EndInvNo").Value = mstrEndInvNo          '設定結束發票編號
            ' DBNull is sent when the invoice date was never set, which matches the condition
            ' SetSQL leaves out.
            .Parameters("@BegInvDate").Value = IIf(mstrBegInvDate = "", DBNull.Value, mstrBegInvDate)   '設定起始發票日期
            .Parameters("@EndInvDate").Value = IIf(mstrEndInvDate = "", DBNull.Value, mstrEndInvDate) '設定結束發票日期

        End With
    End Sub

    ''' <summary>
    ''' Builds write commands for both adapters, all bound to one new connection that is closed on
    ''' exit; DbDataAdapter.Update opens a closed connection for its work and closes it again. Each
    ''' parameter reads its value from the DataRow column named as its source column.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim mySQL As String
        Dim cmdTmp As SqlCommand
        Dim cn As New SqlConnection(strConnectionString)

        cn.Open()
        Try
            '宣告SqlDataAdapter的DeleteCommand屬性
            mySQL = ""
            mySQL &= "DELETE FROM DeliveryMaster WHERE DeliveryID = @DeliveryID "
            cmdTmp = New SqlCommand(mySQL, cn)
            AddMasterParameters(cmdTmp)
            sdaDeliveryMaster.DeleteCommand = cmdTmp

            '宣告SqlDataAdapter的InsertCommand屬性
            mySQL = ""
            mySQL &= "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID, SalesManID, DeliveryProperty, DeliveryAddress, InvoiceNo, InvoiceDate, CustomerOrderNo, SubTotal, ValueAddTax, Amount, AccountReceivable, Received, LimitDate, VoucID, TaxType, UserNo, ModUser, Notes ,InvType) "
            mySQL &= "VALUES (@DeliveryID, @DeliveryDate, @CustomerID, @SalesManID, @DeliveryProperty, @DeliveryAddress, @InvoiceNo, @InvoiceDate, @CustomerOrderNo, @SubTotal, @ValueAddTax, @Amount, @AccountReceivable, @Received, @LimitDate, @VoucID, @TaxType, @UserNo, @ModUser, @Notes,@InvType) "
            cmdTmp = New SqlCommand(mySQL, cn)
            AddMasterParameters(cmdTmp)

            sdaDeliveryMaster.InsertCommand = cmdTmp

            '宣告SqlDataAdapter的UpdateCommand屬性
            mySQL = ""
            mySQL &= "UPDATE DeliveryMaster "
            mySQL &= "SET DeliveryID = @DeliveryID, DeliveryDate = @DeliveryDate, CustomerID = @CustomerID, SalesManID = @SalesManID, DeliveryProperty = @DeliveryProperty, DeliveryAddress = @DeliveryAddress, InvoiceNo = @InvoiceNo, InvoiceDate = @InvoiceDate, CustomerOrderNo = @CustomerOrderNo, SubTotal = @SubTotal, ValueAddTax = @ValueAddTax, Amount = @Amount, AccountReceivable = @AccountReceivable, Received = @Received, LimitDate = @LimitDate, VoucID = @VoucID, TaxType = @TaxType, UserNo = @UserNo, ModUser = @ModUser, Notes = @Notes , InvType = @InvType "
            ' The WHERE key uses the row's Original DeliveryID, so an order whose number was
            ' edited still updates the stored row.
            mySQL &= "WHERE (DeliveryID = @oldDeliveryID) "
            cmdTmp = New SqlCommand(mySQL, cn)
            AddMasterParameters(cmdTmp)
            ' SourceVersion Original makes the adapter read the value from before the edits, while
            ' @DeliveryID carries the new one.
            cmdTmp.Parameters.Add("@oldDeliveryID", SqlDbType.VarChar, 10, "DeliveryID").SourceVersion = DataRowVersion.Original
            sdaDeliveryMaster.UpdateCommand = cmdTmp

            '宣告SqlDataAdapter的DeleteCommand屬性
            mySQL = ""
            ' Detail lines are keyed by DeliveryID plus SEQ.
            mySQL &= "DELETE FROM DeliveryDetail WHERE DeliveryID = @DeliveryID AND SEQ = @SEQ"
            cmdTmp = New SqlCommand(mySQL, cn)
            AddDetailParameters(cmdTmp)
            sdaDeliveryDetail.DeleteCommand = cmdTmp

            '宣告SqlDataAdapter的InsertCommand屬性
            mySQL = ""
            mySQL &= "INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID, SalesQuantity, SalesUnitPrice, SalesAmount,UserNo,ModUser,DiscountRate,Notes) "
            mySQL &= "VALUES (@DeliveryID, @SEQ, @ProductID, @SalesQuantity, @SalesUnitPrice, @SalesAmount,@UserNo,@ModUser,@DiscountRate,@Notes)"
            cmdTmp = New SqlCommand(mySQL, cn)
            AddDetailParameters(cmdTmp)
            sdaDeliveryDetail.InsertCommand = cmdTmp

            '宣告SqlDataAdapter的UpdateCommand屬性
            mySQL = ""
            mySQL &= "UPDATE DeliveryDetail SET DeliveryID = @DeliveryID, SEQ = @SEQ, ProductID = @ProductID, SalesQuantity = @SalesQuantity, SalesUnitPrice = @SalesUnitPrice, SalesAmount = @SalesAmount ,UserNo = @UserNo,ModUser = @ModUser , DiscountRate = @DiscountRate,Notes = @Notes "
            ' Both key parts come from Original values, so renumbering a line or moving it to
            ' another order still updates the right stored row.
            mySQL &= "WHERE (DeliveryID = @oldDeliveryID) AND (SEQ = @oldSEQ) "
            cmdTmp = New SqlCommand(mySQL, cn)
            AddDetailParameters(cmdTmp)
            cmdTmp.Parameters.Add("@oldDeliveryID", SqlDbType.VarChar, 10, "DeliveryID").SourceVersion = DataRowVersion.Original
            cmdTmp.Parameters.Add("@oldSEQ", SqlDbType.Int, 4, "SEQ").SourceVersion = DataRowVersion.Original
            sdaDeliveryDetail.UpdateCommand = cmdTmp

        Catch e As Exception
        End Try
        cn.Close()
    End Sub

    ''' <summary>
    ''' The last argument of each Add is the DataTable column the parameter reads during Update;
    ''' these names must match both the SQL placeholders and the columns that CreateDataSet selects.
    ''' </summary>
    Private Sub AddMasterParameters(ByVal cmd As SqlCommand)
        With cmd.Parameters
            .Add("@DeliveryID", SqlDbType.VarChar, 10, "DeliveryID")
            .Add("@DeliveryDate", SqlDbType.DateTime, 8, "DeliveryDate")
            .Add("@CustomerID", SqlDbType.VarChar, 8, "CustomerID")
            .Add("@SalesManID", SqlDbType.VarChar, 4, "SalesManID")
            .Add("@DeliveryProperty", SqlDbType.VarChar, 1, "DeliveryProperty")
            .Add("@DeliveryAddress", SqlDbType.VarChar, 50, "DeliveryAddress")
            .Add("@InvoiceNo", SqlDbType.VarChar, 10, "InvoiceNo")
            .Add("@InvoiceDate", SqlDbType.DateTime, 8, "InvoiceDate")
            .Add("@CustomerOrderNo", SqlDbType.VarChar, 15, "CustomerOrderNo")
            .Add("@SubTotal", SqlDbType.Decimal, 13, "SubTotal")
            .Add("@ValueAddTax", SqlDbType.Decimal, 13, "ValueAddTax")
            .Add("@Amount", SqlDbType.Decimal, 13, "Amount")
            .Add("@AccountReceivable", SqlDbType.Decimal, 13, "AccountReceivable")
            .Add("@Received", SqlDbType.Decimal, 13, "Received")
            .Add("@LimitDate", SqlDbType.DateTime, 8, "LimitDate")
            .Add("@VoucID", SqlDbType.VarChar, 10, "VoucID")
            .Add("@TaxType", SqlDbType.VarChar, 1, "TaxType")
            .Add("@UserNo", SqlDbType.VarChar, 10, "UserNo")
            .Add("@ModUser", SqlDbType.VarChar, 10, "ModUser")
            .Add("@Notes", SqlDbType.VarChar, 100, "Notes")
            .Add("@InvType", SqlDbType.VarChar, 3, "InvType")
        End With
    End Sub

    Private Sub AddDetailParameters(ByVal cmd As SqlCommand)
        With cmd.Parameters
            .Add(New SqlParameter("@DeliveryID", SqlDbType.VarChar, 10, "DeliveryID"))
            .Add(New SqlParameter("@SEQ", SqlDbType.Int, 4, "SEQ"))
            .Add(New SqlParameter("@ProductID", SqlDbType.VarChar, 20, "ProductID"))
            ' The decimal parameters are declared with precision 12 and scale 0 and read the
            ' Current row version.
            .Add(New SqlParameter("@SalesQuantity", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 12, 0, "SalesQuantity", DataRowVersion.Current, Nothing))
            .Add(New SqlParameter("@SalesUnitPrice", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 12, 0, "SalesUnitPrice", DataRowVersion.Current, Nothing))
            .Add(New SqlParameter("@SalesAmount", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 12, 0, "SalesAmount", DataRowVersion.Current, Nothing))
            .Add(New SqlParameter("@UserNo", SqlDbType.VarChar, 10, "UserNo"))
            .Add(New SqlParameter("@ModUser", SqlDbType.VarChar, 10, "ModUser"))
            .Add(New SqlParameter("@DiscountRate", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 12, 0, "DiscountRate", DataRowVersion.Current, Nothing))
            .Add(New SqlParameter("@Notes", SqlDbType.VarChar, 100, "Notes"))
        End With
    End Sub

    '加入新的出貨單單號
    Public Function AddDeliveryID(ByVal strCriterial As String) As String
        ' Returns the next order number for a prefix. An empty argument means today's date, a date
        ' string is turned into its date prefix, and anything else is used as given. It then looks
        ' up the largest existing ID with that prefix and passes it to AutoIncreseNo; if none
        ' exists or anything fails, the result is the prefix followed by "01".
        Dim cmd As SqlCommand
        Dim mySQL As String
        Dim cn As SqlConnection
        Dim intLen As Integer
        '取得現在日期
        Dim StrID As String = ""
        Dim myUtility As New Utility
        '   設定開頭自動編號值(年月)
        If strCriterial = "" Then
            strCriterial = myUtility.AutoDateToString(Today)
        Else
            If IsDate(strCriterial) Then
                strCriterial = myUtility.AutoDateToString(CDate(strCriterial))
            End If
        End If
        '設定自動編號值
        StrID = strCriterial & "01"
        ' The prefix length drives LEFT(...), so only IDs that start with exactly this prefix
        ' count; e.g. for "P" only the first character is compared.
        intLen = Len(strCriterial)
        Dim rdr As SqlDataReader
        Try
            cn = New SqlConnection(MyBase.ConnectionString)
            cn.Open()
            mySQL = ""
            mySQL &= "SELECT Max(DeliveryID) As MaxID FROM DeliveryMaster "
            If strCriterial <> "" Then
                mySQL &= "WHERE LEFT(DeliveryID," & intLen.ToString & ") = @Criterial "
            End If
            cmd = New SqlCommand(mySQL, cn)
            cmd.Parameters.Add("@Criterial", SqlDbType.VarChar, 10).Value = strCriterial
            rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' MAX over no matching rows still returns one row holding NULL, hence the DBNull check
            ' rather than relying on Read alone.
            If rdr.Read() Then
                If Not (rdr("MaxID") Is DBNull.Value) Then
                    StrID = rdr.GetString(0)
                    Dim myUtility1 As New Utility
                    StrID = myUtility1.AutoIncreseNo(StrID)
                End If
            End If
            rdr.Close()
            cn.Close()
        Catch ex As Exception
            Dim s As String = ex.Message
        End Try
        Return StrID
    End Function

    '確認出貨單號在資料庫中是否存在, 存在時傳回 False, 不存在時傳回 True
    Public Function CheckDeliveryID(ByVal CurrentID As String) As Boolean
        ' Returns True when the stored procedure's scalar is 0, which the header comment reads as
        ' the ID not existing; if no row comes back, ExecuteScalar gives Nothing, CInt turns that
        ' into 0, and the result is also True.
        Dim cn As New SqlConnection(MyBase.ConnectionString)
        Dim cmd As New SqlCommand("sp_INVCheckDeliveryID", cn)
        cn.Open()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@DeliveryID", SqlDbType.NVarChar, 10)
        cmd.Parameters("@DeliveryID").Value = CurrentID
        Dim blnResult As Boolean = (CInt(cmd.ExecuteScalar) = 0)
        cn.Close()
        Return blnResult
    End Function

    '選取單號的出貨明細資料
    Public Function SelectDeliveryDetail(ByVal DeliveryID As String) As DataSet
        ' Any fill error is discarded, so a failure looks the same as an order with no lines: an
        ' empty DataSet.
        Dim cn As New SqlConnection(MyBase.ConnectionString)
        Dim cmd As New SqlCommand("sp_SelectDeliveryDetail", cn)
        Dim da As New SqlDataAdapter(cmd)
        Dim ds As New DataSet
        ' Opened first, so Fill leaves the connection open and it is closed here.
        cn.Open()
        With cmd
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add("@DeliveryID", DeliveryID)
            Try
                da.Fill(ds)
            Catch e As Exception
            End Try
        End With
        cn.Close()
        Return ds
    End Function

    ''' <summary>
    ''' Adding goes through UpdateDataSet; an exception that escapes it returns False without
    ''' recording a message.
    ''' </summary>
    Protected Overloads Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            '傳回未含訊息的錯誤內容

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends detail changes before master changes, so lines are removed ahead of the order they
    ''' belong to; any pending inserts or edits in those tables are sent too, and each adapter is
    ''' skipped when its table has no changes.
    ''' </summary>
    Protected Overloads Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then
                sdaDeliveryDetail.Update(inDS, DetailTableName)
            End If
            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then
                sdaDeliveryMaster.Update(inDS, MasterTableName)
            End If
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch e As Exception
            '傳回未含訊息的錯誤內容
            SetErrorMsg(e.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sends only Modified rows, master first, from the copies GetChanges returns; the adapter
    ''' accepts changes on those copies, so the rows in inDS keep their Modified state.
    ''' </summary>
    Protected Overloads Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Try
            Dim myData As DataTable = inDS.Tables(MasterTableName).GetChanges(DataRowState.Modified)
            If Not myData Is Nothing Then
                sdaDeliveryMaster.Update(myData)
            End If

            myData = inDS.Tables(DetailTableName).GetChanges(DataRowState.Modified)
            If Not myData Is Nothing Then
                sdaDeliveryDetail.Update(myData)
            End If
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch e As Exception
            '傳回未含訊息的錯誤內容
            SetErrorMsg(e.Message)
            Return False
        End Try
        Return True
    End Function

    '更新出貨資料主檔

    Public Function UpdateMaster(ByRef inDS As DataSet) As Boolean
        ' Returns True only if the adapter reports at least one affected row; a table with no
        ' pending changes, or a missing table, gives False.
        Try
            Dim iRecordAffect As Integer
            Dim dt As DataTable = inDS.Tables(MasterTableName)
            If Not dt Is Nothing Then
                iRecordAffect = sdaDeliveryMaster.Update(dt)
            End If
            Return CBool(iRecordAffect > 0)
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch e As Exception
            '傳回未含訊息的錯誤內容
            SetErrorMsg(e.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A Nothing DataSet exits at once and returns False, the Boolean default, with no error
    ''' recorded. Master changes go before detail changes, so a new order exists before its lines
    ''' are inserted.
    ''' </summary>
    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        If inDS Is Nothing Then Exit Function

        Try
            ' Builds the adapters and their commands on demand; this runs the select queries with
            ' the current filter, and the DataSet it returns is discarded.
            If sdaDeliveryMaster Is Nothing Or sdaDeliveryDetail Is Nothing Then
                CreateDataSet()
            End If
            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then
                sdaDeliveryMaster.Update(inDS, MasterTableName)
            End If
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then
                sdaDeliveryDetail.Update(inDS, DetailTableName)
            End If
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch e As Exception
            '傳回未含訊息的錯誤內容
            SetErrorMsg(e.Message)
            Return False
        End Try
        Return True
    End Function
End Class
