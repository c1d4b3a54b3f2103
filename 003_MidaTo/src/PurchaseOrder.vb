' Loads purchase orders and their line items from SQL Server into one DataSet, and writes edits
' back through the same two adapters. Callers set the write-only filter properties first.
' CreateDataSet then builds a WHERE fragment with SetSQL, binds values with AddSelectCommand_parm
' and fills the PurchaseMaster and PurchaseDetail tables, after which SetSqlCommand attaches
' insert, update and delete commands to both adapters. The update overrides reuse those adapters,
' so CreateDataSet must have run first; UpdateDataSet calls it itself when either adapter is
' missing. AddPurchaseID, CheckPurchaseID and SelectPurchaseDetail each open their own connection
' and do not touch the adapters.
Option Strict On 
Imports System.Data.SqlClient
Imports SBPDAL

Public Class PurchaseOrder
    Inherits DALBase

#Region "Event"
    Public Event ConnectionFailure(ByVal reason As String)

#End Region

    ''' <summary>
    ''' These names label the tables inside the DataSet. Fill, GetChanges and Update all look the
    ''' tables up by them, so renaming one must be done here only.
    ''' </summary>
    Const MasterTableName As String = "PurchaseMaster" '定義Table名稱
    Const DetailTableName As String = "PurchaseDetail" '定義Table名稱
    '宣告一個SqlDataAdapter
    Private sdaPurchaseMaster As SqlDataAdapter     '宣告一個SqlDataAdapter
    Private sdaPurchaseDetail As SqlDataAdapter     '宣告一個SqlDataAdapter

    ''' <summary>
    ''' These are the default bounds when no setter is called: an empty start ID and an end ID of
    ''' Chr(255), the same end marker that EndID appends.
    ''' </summary>
    Private mstrBegID As String = "" 'Where PurchaseID>=@BegPurchaseID  And PurchaseID<=@EndPurchaseID 
    Private mstrEndID As String = Chr(255) 'Where PurchaseID>=@BegPurchaseID And PurchaseID<=@EndPurchaseID 
    Private mstrBegDate As String = "1911/1/1" 'Where PurchaseDate>=@PurchaseDate
    Private mstrEndDate As String = "9999/12/31" 'Where  PurchaseDate<=@PurchaseDate
    Private mstrProperty As String = "" 'PurchaseProperty = @PurchaseProperty 
    Private mstrBegInv As String = "" 'PurchaseMaster.InvoiceNo >= @BegInvNo 
    Private mstrEndInv As String = "" 'PurchaseMaster.InvoiceNo <= @EndInvNo
    ''' <summary>
    ''' The invoice bounds start empty, so SetSQL leaves out the invoice-date conditions and their
    ''' parameters are sent as DBNull until a setter stores a value.
    ''' </summary>
    Private mstrBegInvDate As String = "" 'Where  InvoiceDate>=@InvoiceDate
    Private mstrEndInvDate As String = "" 'Where  InvoiceDate <= @InvoiceDate

    Private mstrSupplier As String = "" ' Supplier.SupplierAttribName = @Supplier
    ''' <summary>
    ''' The flag always adds exactly one PurchaseProperty condition in SetSQL, whichever value it
    ''' holds.
    ''' </summary>
    Private mstrIsPurchase As Boolean = True ' true: PurchaseProperty < '4',false: PurchaseProperty ='4'

#Region "Public Property"
    '採購單號起
    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property
    '採購單號迄
    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) is appended so that an end value such as "A1" becomes "A1" followed by that
            ' character. In a plain character ordering, longer IDs that start with "A1" then still
            ' compare at or below the bound.
            mstrEndID = Value & Chr(255)
        End Set
    End Property
    '採購日期起
    Public WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            ' Input that is not a date, including an empty string, falls back to the default bound
            ' instead of being kept.
            mstrBegDate = IIf(IsDate(Value), Value, "1911/1/1").ToString()
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property
    '採購日期迄
    Public WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            mstrEndDate = IIf(IsDate(Value), Value, "9999/12/31").ToString()
            mstrEndDate = Format(mstrEndDate, "Short Date")
        End Set
    End Property
    '進貨類別
    Public WriteOnly Property PurchaseProperty() As String
        Set(ByVal Value As String)
            mstrProperty = Value
        End Set
    End Property
    '發票號碼起
    Public WriteOnly Property BegInv() As String
        Set(ByVal Value As String)
            mstrBegInv = Value
        End Set
    End Property
    '發票號碼迄
    Public WriteOnly Property EndInv() As String
        Set(ByVal Value As String)
            mstrEndInv = Value
        End Set
    End Property
    '發票日期起
    Public WriteOnly Property BegInvDate() As String
        Set(ByVal Value As String)
            ' This setter uses the same fallback as the purchase-date setters. Unlike the initial
            ' empty value, any call to it turns on the InvoiceDate condition in SetSQL, even when
            ' the input is not a date.
            mstrBegInvDate = If(IsDate(Value), Value, "1911/1/1")
            mstrBegInvDate = Format(mstrBegInvDate, "Short Date")
        End Set
    End Property
    '發票日期迄
    Public WriteOnly Property EndInvDate() As String
        Set(ByVal Value As String)
            mstrEndInvDate = If(IsDate(Value), Value, "9999/12/31")
            mstrEndInvDate = Format(mstrEndInvDate, "Short Date")
        End Set
    End Property
    '廠商
    Public WriteOnly Property Supplier() As String
        Set(ByVal Value As String)
            mstrSupplier = Value
        End Set
    End Property
    '類別，採購或其他
    Public WriteOnly Property IsPurchase() As Boolean
        Set(ByVal Value As Boolean)
            mstrIsPurchase = Value
        End Set
    End Property

#End Region


    '----------------------- 建立Dataset --------------------------
    Public Overrides Function CreateDataSet() As DataSet
        ' The filter fragment is built once and used for both queries, so the master and detail
        ' tables describe the same set of orders. Failures are recorded with SetErrorMsg, and the
        ' DataSet is still returned, possibly holding only the master table or none.
        Dim conn As String = ConnectionString
        Dim ds As New DataSet
        Dim strBuilder As New System.Text.StringBuilder
        Dim strSQL As String
        ' Every condition in the fragment starts with "And", so it can follow the fixed purchase
        ' ID range in each WHERE clause.
        strSQL = SetSQL()
        Try
            strBuilder.Remove(0, strBuilder.Length)
            '宣告SqlDataAdapter，由受到的參數建立Select Command
            strBuilder.Append("SELECT PurchaseID, CONVERT (varchar, PurchaseDate, 111) AS PurchaseDate, PurchaseMaster.SupplierID, " & _
                "PurchaseProperty, EmployeeID, PurchaseMaster.InvoiceNo, CONVERT (varchar, InvoiceDate, 111) AS InvoiceDate, SubTotal, ValueAddTax, " & _
                "Amount, AccountPayable, Paid, CONVERT( varchar ,LimitDate,111 ) AS LimitDate, " & _
                "UserNo, ModUser, TaxType, PurchaseMaster.Notes, VoucID,")
            strBuilder.Append("Supplier.SupplierAttribName , SalesMan.ChineseName ")
            strBuilder.Append("From PurchaseMaster ")
            strBuilder.Append("LEFT OUTER JOIN Supplier " & _
                "ON PurchaseMaster.SupplierID = Supplier.SupplierID ")
            strBuilder.Append("LEFT OUTER JOIN SalesMan ON SalesMan.SalesManID = PurchaseMaster.EmployeeID ")
            strBuilder.Append("WHERE PurchaseID>=@BegPurchaseID  And PurchaseID<=@EndPurchaseID ")
            strBuilder.Append(strSQL)
            strBuilder.Append("Order by PurchaseDate,PurchaseMaster.PurchaseID;")
            sdaPurchaseMaster = New SqlDataAdapter(strBuilder.ToString, conn)
            ' Parameter values are read from the fields at this moment. Changing a property later
            ' affects only the next CreateDataSet call.
            AddSelectCommand_parm(sdaPurchaseMaster.SelectCommand)
            sdaPurchaseMaster.Fill(ds, MasterTableName)
            strBuilder.Remove(0, strBuilder.Length)
            ' PurchaseDate is returned as text through CONVERT style 111 (yyyy/mm/dd). When a row
            ' is written back, the DateTime parameters of the write commands carry that text into
            ' the date columns.
            strBuilder.Append("SELECT PurchaseDetail.PurchaseID,PurchaseDetail.SEQ, PurchaseDetail.ProductID, Product.ProductName, PurchaseDetail.PurchaseQuantity," & _
                "PurchaseDetail.Unit, PurchaseDetail.PurchaseUnitPrice, PurchaseDetail.PurchaseAmount ,")
            strBuilder.Append("PurchaseDetail.UserNo,PurchaseDetail.ModUser,PurchaseDetail.Notes , DiscountRate FROM PurchaseDetail ")
            strBuilder.Append("INNER JOIN Product ON PurchaseDetail.ProductID = Product.ProductID  ")
            ' The detail query joins PurchaseMaster and Supplier so that the shared fragment's
            ' columns (PurchaseDate, InvoiceDate, PurchaseProperty, Supplier.SupplierAttribName)
            ' resolve. This limits the details to the orders the master query returned.
            strBuilder.Append("INNER JOIN PurchaseMaster ON PurchaseDetail.PurchaseID = PurchaseMaster.PurchaseID ")
            strBuilder.Append("LEFT JOIN Supplier ON PurchaseMaster.SupplierID = Supplier.SupplierID ")
            strBuilder.Append("WHERE PurchaseDetail.PurchaseID>=@BegPurchaseID And PurchaseDetail.PurchaseID<=@EndPurchaseID ")
            strBuilder.Append(strSQL)
            strBuilder.Append("Order by PurchaseDetail.PurchaseID,PurchaseDetail.SEQ;")
            sdaPurchaseDetail = New SqlDataAdapter(strBuilder.ToString, ConnectionString)
            ' Each command gets its own parameter objects, because a SqlParameter can belong to
            ' only one parameter collection at a time.
            AddSelectCommand_parm(sdaPurchaseDetail.SelectCommand)
            sdaPurchaseDetail.Fill(ds, DetailTableName)
            Dim tbMaster As DataTable = ds.Tables(MasterTableName)
            Dim tbDetail As DataTable = ds.Tables(DetailTableName)
            Dim MasterPrimaryKeys As String = "PurchaseID"
            Dim MasterForeignKeys As String = "PurchaseOrder"
            ' The relation is built only after both Fill calls, since it needs both tables present
            ' in ds.
            Dim rel As DataRelation = CreateDataRelation(tbMaster, tbDetail, MasterPrimaryKeys, MasterForeignKeys)
            ds.Relations.Add(rel)
            sdaPurchaseDetail.Fill(ds, "PurchaseMaster.PurchaseOrder")
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number) '設定錯誤訊息
        Catch ex As Exception
            SetErrorMsg(ex.Message) '設定錯誤訊息
        End Try
        '取得連接字串，建立SqlConnection
        SetSqlCommand()
        Return ds
    End Function
    '設定查詢條件
    Private Function SetSQL() As String
        ' For example, with IsPurchase True and only Supplier set, the result is "And
        ' PurchaseDate>=@BegPurchaseDate And PurchaseDate<=@EndPurchaseDate And
        ' Supplier.SupplierAttribName = @Supplier And PurchaseProperty <'4' ". Each piece ends in
        ' a space so the pieces join cleanly.
        Dim strSQL As New System.Text.StringBuilder
        ' The date setters always store a value, so the purchase-date conditions are always
        ' present. The invoice conditions appear only for the bounds that were set.
        If mstrBegDate <> "" Then strSQL.Append("And PurchaseDate>=@BegPurchaseDate ")
        If mstrEndDate <> "" Then strSQL.Append("And PurchaseDate<=@EndPurchaseDate ")
        If mstrProperty <> "" Then strSQL.Append("And PurchaseProperty = @PurchaseProperty ")
        If mstrBegInv <> "" Then strSQL.Append("And PurchaseMaster.InvoiceNo>=@BegInvNo ")
        If mstrEndInv <> "" Then strSQL.Append("And PurchaseMaster.InvoiceNo<=@EndInvNo ")
        If mstrBegInvDate <> "" Then strSQL.Append("And InvoiceDate>=@BegInvDate ")
        If mstrEndInvDate <> "" Then strSQL.Append("And InvoiceDate<=@EndInvDate ")
        If mstrSupplier <> "" Then strSQL.Append("And Supplier.SupplierAttribName  = @Supplier ")
        ' The two branches are exclusive. For example, PurchaseProperty "4" combined with
        ' IsPurchase True yields both "= @PurchaseProperty" and "<'4'", and the query matches no
        ' rows.
        If mstrIsPurchase Then
            strSQL.Append("And PurchaseProperty <'4' ")
        Else
            strSQL.Append("And PurchaseProperty ='4' ")
        End If
        Return strSQL.ToString()
    End Function
    '設定查詢參數
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlCommand)
        ' All ten parameters are added, whichever conditions SetSQL emitted; the ones the SQL does
        ' not reference are simply sent unused.
        With cmd
            '加入參數
            .Parameters.Add("@BegPurchaseID", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndPurchaseID", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegPurchaseDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndPurchaseDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@PurchaseProperty", SqlDbType.NVarChar, 1)
            .Parameters.Add("@BegInvNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndInvNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@Supplier", SqlDbType.NVarChar, 10)
            .Parameters("@BegPurchaseID").Value = mstrBegID
            .Parameters("@EndPurchaseID").Value = mstrEndID
            .Parameters("@BegPurchaseDate").Value = mstrBegDate
            .Parameters("@EndPurchaseDate").Value = mstrEndDate
            .Parameters("@PurchaseProperty").Value = mstrProperty
            .Parameters("@BegInvNo").Value = mstrBegInv
            .Parameters("@EndInvNo").Value = mstrEndInv
            ' An empty invoice date becomes DBNull because "" cannot be sent as a DateTime. In
            ' that case SetSQL has also left out the matching condition.
            .Parameters("@BegInvDate").Value = IIf(mstrBegInvDate = "", DBNull.Value, mstrBegInvDate)
            .Parameters("@EndInvDate").Value = IIf(mstrEndInvDate = "", DBNull.Value, mstrEndInvDate)
            .Parameters("@Supplier").Value = mstrSupplier
        End With
    End Sub
    '建立 Database 新增、刪除、更新的指令
    Private Sub SetSqlCommand()
        ' All six write commands share one connection, which is opened and closed here. When an
        ' adapter's Update runs later, it opens the closed connection itself and closes it again
        ' afterwards.
        Dim cmd As SqlCommand
        Dim conn As SqlConnection
        Dim strBuilder As New System.Text.StringBuilder
        '宣告SqlConnection
        conn = New SqlConnection(ConnectionString)
        conn.Open()
        strBuilder.Remove(0, strBuilder.Length)
        strBuilder.Append("INSERT INTO PurchaseMaster(")
        strBuilder.Append("PurchaseID, PurchaseDate, SupplierID, PurchaseProperty, EmployeeID, InvoiceNo, InvoiceDate, ")
        strBuilder.Append("SubTotal, ValueAddTax, Amount, AccountPayable, Paid, LimitDate, UserNo, ModUser, TaxType, Notes) ")
        strBuilder.Append("VALUES (@PurchaseID, @PurchaseDate, @SupplierID, @PurchaseProperty, @EmployeeID, @InvoiceNo, @InvoiceDate, " & _
            "@SubTotal, @ValueAddTax, @Amount, @AccountPayable, @Paid, @LimitDate, @UserNo, @ModUser, @TaxType, @Notes) ")
        '---------------PurchaseMaster New Command-----------------------
        cmd = New SqlCommand(strBuilder.ToString, conn)
        AddMasterParameters(cmd)
        ' The parameters are bound by source column name, so at Update time each command takes its
        ' values from the changed row it is applied to.
        sdaPurchaseMaster.InsertCommand = cmd
        ' The delete command reuses the full master parameter set although its SQL names only
        ' @PurchaseID; the other parameters are sent unused.
        cmd = New SqlCommand("DELETE FROM PurchaseMaster WHERE PurchaseID = @PurchaseID", conn)
        AddMasterParameters(cmd)
        sdaPurchaseMaster.DeleteCommand = cmd
        strBuilder.Remove(0, strBuilder.Length)
        ' SET writes the current PurchaseID, while WHERE matches @oldPurchaseID taken from the
        ' row's Original version. For example, a row loaded as "A1" and edited to "A2" is found by
        ' "A1" and saved as "A2". UserNo is written only by the insert; updates change ModUser
        ' instead.
        strBuilder.Append("UPDATE PurchaseMaster SET PurchaseID = @PurchaseID , ")
        strBuilder.Append("PurchaseDate = @PurchaseDate, SupplierID = @SupplierID, PurchaseProperty = @PurchaseProperty, " & _
            "InvoiceNo = @InvoiceNo, SubTotal = @SubTotal, ValueAddTax = @ValueAddTax, Amount = @Amount, " & _
            "AccountPayable = @AccountPayable, Paid = @Paid, LimitDate = @LimitDate, " & _
            "ModUser = @ModUser,")
        strBuilder.Append("EmployeeID = @EmployeeID, InvoiceDate = @InvoiceDate, TaxType=@TaxType , Notes=@Notes ")
        strBuilder.Append("WHERE PurchaseID = @oldPurchaseID ")
        cmd = New SqlCommand(strBuilder.ToString, conn)
        AddMasterParameters(cmd)
        cmd.Parameters.Add("@oldPurchaseID", SqlDbType.VarChar, 10, "PurchaseID")
        cmd.Parameters("@oldPurchaseID").SourceVersion = DataRowVersion.Original
        sdaPurchaseMaster.UpdateCommand = cmd
        '------------------------------------------------------------------------------
        strBuilder.Remove(0, strBuilder.Length)
        strBuilder.Append("INSERT INTO PurchaseDetail (PurchaseID, ProductID, SEQ,Unit,Notes , PurchaseQuantity, " & _
            "PurchaseUnitPrice, PurchaseAmount, UserNo, ModUser,DiscountRate) ")
        strBuilder.Append("VALUES (@PurchaseID, @ProductID,@SEQ, @Unit, @Notes, @PurchaseQuantity, " & _
            "@PurchaseUnitPrice, @PurchaseAmount, @UserNo, @ModUser,@DiscountRate) ")
        '---------------PurchaseDetail New Command-----------------------
        cmd = New SqlCommand(strBuilder.ToString, conn)
        AddDetailParameters(cmd)
        sdaPurchaseDetail.InsertCommand = cmd
        '---------------PurchaseDetail Delete Command-----------------------
        strBuilder.Remove(0, strBuilder.Length)
        strBuilder.Append("DELETE FROM PurchaseDetail ")
        strBuilder.Append("WHERE PurchaseID = @PurchaseID And SEQ=@SEQ ")
        cmd = New SqlCommand(strBuilder.ToString, conn)
        AddDetailParameters(cmd)
        sdaPurchaseDetail.DeleteCommand = cmd
        '---------------PurchaseDetail Update Command-----------------------
        strBuilder.Remove(0, strBuilder.Length)
        strBuilder.Append("UPDATE PurchaseDetail SET PurchaseID = @PurchaseID , ProductID = @ProductID, PurchaseQuantity = @PurchaseQuantity, " & _
            "PurchaseUnitPrice = @PurchaseUnitPrice, " & _
            "PurchaseAmount = @PurchaseAmount, " & _
            "ModUser = @ModUser, ")
        strBuilder.Append("SEQ = @SEQ, Unit = @Unit , Notes = @Notes,DiscountRate = @DiscountRate ")
        ' Detail updates key on the original PurchaseID and SEQ, so either of them can be changed
        ' on an existing line.
        strBuilder.Append("WHERE PurchaseID = @oldPurchaseID And SEQ=@oldSEQ ")
        cmd = New SqlCommand(strBuilder.ToString, conn)
        AddDetailParameters(cmd)
        cmd.Parameters.Add("@oldPurchaseID", SqlDbType.VarChar, 10, "PurchaseID").SourceVersion = DataRowVersion.Original
        cmd.Parameters.Add("@oldSEQ", SqlDbType.Int, 4, "SEQ").SourceVersion = DataRowVersion.Original
        sdaPurchaseDetail.UpdateCommand = cmd
        conn.Close()
    End Sub

    ''' <summary>
    ''' Each source column name must match a column of the loaded PurchaseMaster table, as aliased
    ''' in the master select. The parameters are named, so the order in which they are added does
    ''' not matter.
    ''' </summary>
    Private Sub AddMasterParameters(ByRef cmd As SqlCommand)
        cmd.Parameters.Add("@PurchaseID", SqlDbType.VarChar, 10, "PurchaseID")
        cmd.Parameters.Add("@PurchaseDate", SqlDbType.DateTime, 10, "PurchaseDate")
        cmd.Parameters.Add("@SupplierID", SqlDbType.VarChar, 8, "SupplierID")
        cmd.Parameters.Add("@PurchaseProperty", SqlDbType.VarChar, 1, "PurchaseProperty")
        cmd.Parameters.Add("@EmployeeID", SqlDbType.VarChar, 10, "EmployeeID")
        cmd.Parameters.Add("@InvoiceNo", SqlDbType.VarChar, 10, "InvoiceNo")
        cmd.Parameters.Add("@InvoiceDate", SqlDbType.DateTime, 10, "InvoiceDate")
        cmd.Parameters.Add("@SubTotal", SqlDbType.Decimal, 13, "SubTotal")
        cmd.Parameters.Add("@ValueAddTax", SqlDbType.Decimal, 13, "ValueAddTax")
        cmd.Parameters.Add("@Amount", SqlDbType.Decimal, 13, "Amount")
        cmd.Parameters.Add("@TaxType", SqlDbType.VarChar, 1, "TaxType")
        cmd.Parameters.Add("@Notes", SqlDbType.VarChar, 100, "Notes")
        cmd.Parameters.Add("@AccountPayable", SqlDbType.Decimal, 13, "AccountPayable")
        cmd.Parameters.Add("@Paid", SqlDbType.Decimal, 13, "Paid")
        cmd.Parameters.Add("@LimitDate", SqlDbType.DateTime, 9, "LimitDate")
        cmd.Parameters.Add("@UserNo", SqlDbType.VarChar, 10, "UserNo")
        cmd.Parameters.Add("@ModUser", SqlDbType.VarChar, 10, "ModUser")
    End Sub

    ''' <summary>
    ''' ProductName is loaded by the detail select but is never written. Only the columns listed
    ''' here reach PurchaseDetail.
    ''' </summary>
    Private Sub AddDetailParameters(ByRef cmd As SqlCommand)
        cmd.Parameters.Add("@PurchaseID", SqlDbType.VarChar, 10, "PurchaseID")
        cmd.Parameters.Add("@SEQ", SqlDbType.Int, 4, "SEQ")
        cmd.Parameters.Add("@ProductID", SqlDbType.VarChar, 20, "ProductID")
        cmd.Parameters.Add("@PurchaseQuantity", SqlDbType.Decimal, 13, "PurchaseQuantity")
        cmd.Parameters.Add("@Unit", SqlDbType.VarChar, 4, "Unit")
        cmd.Parameters.Add("@PurchaseUnitPrice", SqlDbType.Decimal, 13, "PurchaseUnitPrice")
        cmd.Parameters.Add("@PurchaseAmount", SqlDbType.Decimal, 13, "PurchaseAmount")
        cmd.Parameters.Add("@UserNo", SqlDbType.VarChar, 10, "UserNo")
        cmd.Parameters.Add("@ModUser", SqlDbType.VarChar, 10, "ModUser")
        cmd.Parameters.Add("@Notes", SqlDbType.VarChar, 100, "Notes")
        cmd.Parameters.Add("@DiscountRate", SqlDbType.Decimal, 13, "DiscountRate")
    End Sub

    '---------------------取得採購單號---------------------
    Public Function AddPurchaseID(ByVal strCriterial As String) As String
        Dim cmd As SqlCommand '建立Command
        Dim conn As SqlConnection '建立Connection
        Dim i As Integer
        Dim U As Utility '建立Library物件
        Dim strBuilder As New System.Text.StringBuilder() '建立一個StringBuilder物件
        Dim sdr As SqlDataReader '用來存放從資料庫取出來的資料
        Dim strPurchaseID As String = "" '宣告一個字串
        U = New Utility
        ' An empty criterion becomes a date-based prefix for today, and a date string is converted
        ' the same way. Any other text is used as the prefix unchanged.
        If strCriterial = "" Then
            strCriterial = U.AutoDateToString(Today())
        ElseIf IsDate(strCriterial) Then
            strCriterial = U.AutoDateToString(CDate(strCriterial))
        End If
        '新單號為產生條件+01，如果目前該年份尚無單號，則新單號為條件+"01"
        strPurchaseID = strCriterial & "01"
        ' The prefix length drives LEFT(PurchaseID, i). For example, prefix "AB" gives a default
        ' of "AB01", and only IDs beginning with "AB" are considered for the maximum.
        i = Len(strCriterial)
        Try
            '宣告本類別之Connection
            conn = New SqlConnection(ConnectionString)
            '開啟連接
            conn.Open()
            strBuilder.Remove(0, strBuilder.Length)
            strBuilder.Append("SELECT Max(PurchaseID) As MaxID FROM PurchaseMaster ")
            If strCriterial <> "" Then
                strBuilder.Append("WHERE LEFT(PurchaseID," & i.ToString & ") = @Criterial ")
            End If
            '宣告本類別之Command
            cmd = New SqlCommand(strBuilder.ToString, conn)
            If strCriterial <> "" Then cmd.Parameters.AddWithValue("@Criterial", strCriterial)
            '讀取資料
            sdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If sdr.Read() Then '如果有資料
                ' MAX over no matching rows still returns one row holding NULL. This check, not
                ' Read, therefore decides between the default ID and one derived from the current
                ' maximum.
                If Not TypeOf sdr("MaxID") Is System.DBNull Then '檢查是否為Null值
                    strPurchaseID = sdr.GetString(0) '將讀到的資料給予stPurchaseID這個變數
                    strPurchaseID = U.AutoIncreseNo(strPurchaseID)  '加一後設定
                End If
            End If
            sdr.Close() '關閉SqlDataReader
            conn.Close() '關閉Connection
        Catch ex As Exception
        End Try
        ' The empty Catch means any database failure still returns the default prefix & "01".
        Return strPurchaseID
    End Function
    '檢查採購單號是否存在
    Public Function CheckPurchaseID(ByVal CurrentID As String) As Boolean
        Dim cmd As SqlCommand
        Dim conn As New SqlConnection(ConnectionString)
        cmd = New SqlCommand("sp_INVCheckPurchaseID", conn)

        conn.Open()
        '宣告cmd為儲存程序型態
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@PurchaseID", SqlDbType.NVarChar, 10)
        cmd.Parameters("@PurchaseID").Value = CurrentID
        ' The result is True only when the procedure returns 0. A null scalar (Nothing) converts
        ' to 0 through CType and so also gives True.
        CheckPurchaseID = (CType(cmd.ExecuteScalar(), Integer) = 0)
        conn.Close()
    End Function

    '---------------------讀取SQL Server資料---------------------
    Public Function SelectPurchaseDetail(ByVal PurchaseID As String) As DataSet
        ' The connection is opened before Fill, so Fill leaves it open, and it stays open until
        ' the Close below.
        Dim conn As New SqlConnection(ConnectionString)
        Dim cmd As SqlCommand = New SqlCommand("sp_SelectPurchaseDetail", conn) 'Connection, Command
        Dim da As New SqlDataAdapter(cmd) '建立SqlDataAdapter填入呼叫sp所得的資料
        Dim ds As New DataSet '建立Dataset存放從Data Source取得之資料
        conn.Open() '開啟連接
        With cmd
            .CommandType = CommandType.StoredProcedure '宣告Command為儲存程序型態
            '建立查詢條件參數
            .Parameters.Add("@PurchaseID", PurchaseID)
            ' A failed fill is recorded for GetMessage, and the caller gets an empty DataSet.
            Try
                da.Fill(ds) '填入Dataset
            Catch ex As Exception
                SetErrorMsg(ex.Message)
            End Try
        End With
        conn.Close() '關閉
        Return ds
    End Function
#Region " 資料庫更新函式 "

    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            ' All pending changes, not only added rows, are passed to UpdateDataSet. That method
            ' already catches its own exceptions, so this Catch handles only what escapes it.
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            '設定從底層丟上來的錯誤訊息
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            ' Detail changes are sent before master changes, so an order's PurchaseDetail rows are
            ' deleted before its PurchaseMaster row. Any inserts or edits pending in these tables
            ' are sent too.
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then sdaPurchaseDetail.Update(inDS, DetailTableName)
            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then sdaPurchaseMaster.Update(inDS, MasterTableName)
        Catch ex As SqlException
            '設定從底層丟上來的錯誤訊息
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            '設定從底層丟上來的錯誤訊息
            SetErrorMsg(ex.Message)
            Return False
        End Try
        Return True
    End Function

    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Dim tmptb As DataTable
        Try
            ' Only Modified rows are sent; inserted and deleted rows are left alone. GetChanges
            ' returns a copy, so the adapter accepts changes on the copy, and the rows in inDS
            ' keep their Modified state. Exceptions other than SqlException reach the caller.
            tmptb = inDS.Tables(MasterTableName).GetChanges(DataRowState.Modified)
            If Not tmptb Is Nothing Then sdaPurchaseMaster.Update(tmptb)
            tmptb = inDS.Tables(DetailTableName).GetChanges(DataRowState.Modified)
            If Not tmptb Is Nothing Then sdaPurchaseDetail.Update(tmptb)
        Catch ex As SqlException
            SetErrorMsg(ex.Message)
            Return False
        End Try

        Return True

    End Function

    '只更新第一層,供快速更新欄位使用
    Public Function UpdateMaster(ByRef inDS As DataSet) As Boolean
        ' Every pending change in the master table is sent, and none of the details. The result is
        ' True only when at least one row was affected. A missing table leaves the count at 0, and
        ' an exception skips the Return, so the function's default False comes back.
        Dim tmptb As DataTable
        Dim lngRowsAffected As Integer
        Try
            tmptb = inDS.Tables(MasterTableName)
            If Not tmptb Is Nothing Then lngRowsAffected = sdaPurchaseMaster.Update(tmptb)
            Return lngRowsAffected > 0
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
    End Function

    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        ' Return Nothing in a Boolean function yields False.
        If inDS Is Nothing Then Return Nothing

        Try
            ' When an adapter is missing, CreateDataSet runs the load queries with the current
            ' filters into a DataSet that is discarded, only to build the adapters and their write
            ' commands.
            If sdaPurchaseMaster Is Nothing Or sdaPurchaseDetail Is Nothing Then CreateDataSet()
            ' Master changes go first so that newly inserted orders exist before their detail
            ' lines are inserted.
            If Not inDS.Tables(MasterTableName).GetChanges Is Nothing Then sdaPurchaseMaster.Update(inDS, MasterTableName)
            If Not inDS.Tables(DetailTableName).GetChanges Is Nothing Then sdaPurchaseDetail.Update(inDS, DetailTableName)
            Return True
        Catch ex As SqlException
            '設定從底層丟上來的錯誤訊息
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            '設定從底層丟上來的錯誤訊息
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function
#End Region
End Class
