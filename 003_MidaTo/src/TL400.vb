' Copies data between two SQL Server databases: a web-shop database reached through the HyperWeb
' connection string, and a second database reached through ConnectionString and its spH_ stored
' procedures. Callers set the write-only filter properties, then call one Shift method. Each Shift
' method reads a filtered set from one database into a DataSet, then walks its rows and writes
' them one at a time to the other database. ShiftProduct and ShiftPurchase push products and
' purchases to the web database; ShiftOrder and ShiftHyperWebItem pull web orders and web
' inventory the other way. The Get methods return lookup lists from the web database, and every
' method opens its own connections, so an instance carries only filter values between calls.
Imports System
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient


Public Class TL400
    Inherits SBPDAL.DataObject

    ''' <summary>
    ''' Every Get and Shift method opens a connection with this value, so it must be set before any
    ''' of them is called.
    ''' </summary>
    Dim _HyperWebString As String
    ''' <summary>
    ''' Shared by the three Get methods; each call replaces it with a new adapter, so it only holds
    ''' the last query run.
    ''' </summary>
    Dim sdaModelList As SqlDataAdapter

    'Purchase Parameters
    Dim _PurchaseBegID As String = ""
    ''' <summary>
    ''' With an empty begin ID and a lone Chr(255) end ID, an unset range passes every ID that sorts
    ''' at or below Chr(255).
    ''' </summary>
    Dim _PurchaseEndID As String = Chr(255)
    ''' <summary>
    ''' Fallback range used when no valid purchase date is given.
    ''' </summary>
    Dim _PurchaseBegDate As String = "1911/1/1"
    Dim _PurchaseEndDate As String = "2070/12/31"
    Dim _SupplierID As String = ""

    'Order Parameters
    Dim _OrderBegNo As String = ""
    Dim _OrderEndNo As String = Chr(255)
    ''' <summary>
    ''' These two have no initial value, so both must be set before ShiftOrder, whose date
    ''' parameters read them directly.
    ''' </summary>
    Dim _OrderBegDate As String
    Dim _OrderEndDate As String

    ''' <summary>
    ''' This first product range is read only by ShiftProduct; the second set below is read only by
    ''' ShiftHyperWebItem.
    ''' </summary>
    Dim _HProductBegID As String = ""
    Dim _HProductEndID As String = Chr(255)
    Dim _HItemSpec As String = ""
    Dim _SectionID As Integer = 2
    Dim _IsShow As Boolean = True

    Dim _HProductBegID2 As String = ""
    Dim _HProductEndID2 As String = Chr(255)
    Dim _HItemSpec2 As String = ""

    Public WriteOnly Property HyperWebString() As String
        Set(ByVal Value As String)
            _HyperWebString = Value
        End Set
    End Property

    Public WriteOnly Property HProductBegID() As String
        Set(ByVal Value As String)
            _HProductBegID = Value
        End Set
    End Property

    Public WriteOnly Property HProductEndID() As String
        Set(ByVal Value As String)
            ' Chr(255) is appended to the typed end ID, so an ID that begins with it and continues
            ' with lower characters still passes the <= test.
            _HProductEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property HItemSpec() As String
        Set(ByVal Value As String)
            _HItemSpec = Value
        End Set
    End Property

    Public WriteOnly Property SectionID() As Integer
        Set(ByVal Value As Integer)
            _SectionID = Value
        End Set
    End Property

    Public WriteOnly Property IsShow() As Boolean
        Set(ByVal Value As Boolean)
            _IsShow = Value
        End Set
    End Property

    Public WriteOnly Property PurchaseBegID() As String
        Set(ByVal Value As String)
            _PurchaseBegID = Value
        End Set
    End Property

    Public WriteOnly Property PurchaseEndID() As String
        Set(ByVal Value As String)
            _PurchaseEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property PurchaseBegDate() As String
        Set(ByVal Value As String)
            ' Any text IsDate rejects, including an empty string, falls back to the earliest
            ' default date.
            _PurchaseBegDate = If(IsDate(Value), Value, "1911/1/1")
            _PurchaseBegDate = Format(_PurchaseBegDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property PurchaseEndDate() As String
        Set(ByVal Value As String)
            ' An invalid end date falls back to 2070/1/1, not the 2070/12/31 the field starts
            ' with.
            _PurchaseEndDate = If(IsDate(Value), Value, "2070/1/1")
            _PurchaseEndDate = Format(_PurchaseEndDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property SupplierID() As String
        Set(ByVal Value As String)
            _SupplierID = Value
        End Set
    End Property

    Public WriteOnly Property OrderBegNo() As String
        Set(ByVal Value As String)
            _OrderBegNo = Value
        End Set
    End Property

    Public WriteOnly Property OrderEndNo() As String
        Set(ByVal Value As String)
            _OrderEndNo = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property OrderBegDate() As String
        Set(ByVal Value As String)
            _OrderBegDate = If(IsDate(Value), Value, "1911/1/1")
            _OrderBegDate = Format(_OrderBegDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property OrderEndDate() As String
        Set(ByVal Value As String)
            If IsDate(Value) Then
                ' The order queries test Order_Date < @EndDate, so one day is added to include the
                ' whole end day. For example, 2010/6/30 becomes 2010/7/1, and an order at
                ' 2010/6/30 15:00 still passes.
                _OrderEndDate = CDate(Value).AddDays(1).ToShortDateString
            Else
                _OrderEndDate = "2070/1/1"
            End If
        End Set
    End Property


    Public WriteOnly Property HProductBegID2() As String
        Set(ByVal Value As String)
            _HProductBegID2 = Value
        End Set
    End Property

    Public WriteOnly Property HProductEndID2() As String
        Set(ByVal Value As String)
            _HProductEndID2 = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property HItemSpec2() As String
        Set(ByVal Value As String)
            _HItemSpec2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the ModelList pages whose modelpath belongs to a Model row of type 2, in a table
    ''' named ModelList.
    ''' </summary>
    Public Function GetModelList() As DataSet
        Dim sqlC As New StringBuilder, dsModelList As New DataSet()

        sqlC.Remove(0, sqlC.Length)
        sqlC.Append("Select modellistid,pageTitle from ModelList Where modelpath in ")
        sqlC.Append("(Select modelpath from Model where modeltypeid=2) ")
        sdaModelList = New SqlDataAdapter(sqlC.ToString, _HyperWebString)
        sdaModelList.Fill(dsModelList, "ModelList")
        Return dsModelList
    End Function

    Function GetProductID() As DataSet
        Dim sqlC As New StringBuilder, dsModelHyperWebProduct As New DataSet()

        sqlC.Remove(0, sqlC.Length)
        ' dbcFile pads or cuts ProductID to exactly 20 characters before appending the item name,
        ' giving a fixed-width text column. For example, "A1" becomes "A1" plus 18 spaces plus the
        ' item name.
        sqlC.Append("Select DISTINCT LEFT(ProductINV.ProductID + space(20),20) + Product.item AS dbcFile,ProductINV.ProductID ")
        sqlC.Append("From ProductINV INNER JOIN Product ON ProductINV.ProductID = Product.itemno ")
        sdaModelList = New SqlDataAdapter(sqlC.ToString, _HyperWebString)
        sdaModelList.Fill(dsModelHyperWebProduct, "HyperWebProduct")
        Return dsModelHyperWebProduct

    End Function

    Function GetItemSpec() As DataSet
        Dim sqlC As New StringBuilder, dsHyperWebItemSpec As New DataSet()

        sqlC.Remove(0, sqlC.Length)
        ' Returns each distinct ItemSpec once, from all ProductINV rows.
        sqlC.Append("SELECT DISTINCT ItemSpec FROM ProductINV ")
        sdaModelList = New SqlDataAdapter(sqlC.ToString, _HyperWebString)
        sdaModelList.Fill(dsHyperWebItemSpec, "HyperWebItemSpec")
        Return dsHyperWebItemSpec

    End Function

    ''' <summary>
    ''' Reads products in the HProductBegID–HProductEndID range from the ConnectionString database,
    ''' then adds them to the web database. AddProduct runs once per product, and AddItemSpec runs
    ''' once per row.
    ''' </summary>
    Public Function ShiftProduct() As Integer()
        Dim cnn As New SqlConnection(ConnectionString)
        Dim sqlcmdSelect As New SqlCommand("spH_SelectProduct", cnn)
        Dim sdaSelect As New SqlDataAdapter(sqlcmdSelect)
        Dim ds As New DataSet

        ' Slot 0 counts products added and slot 1 counts item specs added.
        Dim RowCount(1) As Integer
        RowCount(0) = 0
        RowCount(1) = 0
        cnn.Open()
        Try
            With sqlcmdSelect
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@BegID", _HProductBegID)
                .Parameters.Add("@EndID", _HProductEndID)
                .Parameters.Add("@ItemSpec", _HItemSpec)
            End With
            sdaSelect.Fill(ds, "spH_SelectProduct")

            ' A second connection to the web database stays open for the whole loop, while the
            ' first one holds the source connection.
            Dim _cnn As New SqlConnection(_HyperWebString)
            Dim cmdProduct As New SqlCommand("AddProduct", _cnn)
            Dim cmdItemSpec As New SqlCommand("AddItemSpec", _cnn)
            Dim ProductID As String = ""
            Dim img() As Byte
            cmdProduct.CommandType = CommandType.StoredProcedure
            cmdItemSpec.CommandType = CommandType.StoredProcedure
            Dim dv As DataView = ds.Tables("spH_SelectProduct").DefaultView
            Dim iRowsAffected, i As Integer
            _cnn.Open()
            For i = 0 To dv.Count - 1
                ' Only the previous row is compared, so a product is added once only when all of
                ' its spec rows arrive next to each other.
                If ProductID <> CStr(dv(i)("HProductID")).Trim Then
                    ProductID = CStr(dv(i)("HProductID")).Trim
                    With cmdProduct.Parameters
                        .Clear()
                        .Add("@companyID", 1)
                        .Add("@SectionID", _SectionID)
                        .Add("@itemNo", dv(i)("HProductID"))
                        .Add("@item", dv(i)("ProductName"))
                        .Add("@itemDesc", "")
                        ' CInt rounds Price to a whole number using banker's rounding, so 12.5
                        ' becomes 12. Cost and sell both receive this same value.
                        .Add("@cost", CInt(dv(i)("Price")))
                        .Add("@sell", CInt(dv(i)("Price")))
                        .Add("@cImage", SqlDbType.Image).Value = img
                        .Add("@ImageType", "")
                        .Add("@sort", SqlDbType.Int).Value = 0
                        .Add("@isShow", _IsShow)
                    End With
                    iRowsAffected = cmdProduct.ExecuteNonQuery
                    If iRowsAffected >= 1 Then
                        RowCount(0) += 1
                    End If
                End If
                ' Runs for every row, including the first row of each product, so each spec of a
                ' product is sent separately.
                With cmdItemSpec.Parameters
                    .Clear()
                    .Add("@ProductID", SqlDbType.NVarChar, 50).Value = dv(i)("HProductID")
                    .Add("@ItemSpec", SqlDbType.NVarChar, 30).Value = dv(i)("HItemSpec")
                End With
                iRowsAffected = cmdItemSpec.ExecuteNonQuery
                If iRowsAffected >= 1 Then
                    RowCount(1) += 1
                End If
            Next
            _cnn.Close()
        Catch ex As Exception
            ' Only slot 0 is set to -1 on failure. Slot 1 keeps the spec count reached before the
            ' error, and rows already written stay written.
            RowCount(0) = -1
        End Try
        cnn.Close()
        Return RowCount
    End Function

    ''' <summary>
    ''' Copies purchases in the purchase ID and date range, and for the given supplier, into
    ''' ChangeMaster and ChangeDetail in the web database. It returns the number of ChangeMaster
    ''' rows inserted, or -1 on any error.
    ''' </summary>
    Public Function ShiftPurchase() As Integer
        Dim cnn As New SqlConnection(ConnectionString)
        Dim cmdPurchase As New SqlCommand
        Dim ds As New DataSet
        Dim dvPurchaseMater, dvPurchaseDetail As DataView
        Dim sqlC As New StringBuilder
        Dim sdaPurchase As SqlDataAdapter
        Dim RowsAffected As Integer = 0

        Try
            cnn.Open()
            With cmdPurchase
                .CommandText = "spH_SelectPurchaseMaster"
                .CommandType = CommandType.StoredProcedure
                .Connection = cnn
                .Parameters.Clear()
                .Parameters.Add("@BegID", SqlDbType.VarChar).Value = _PurchaseBegID
                .Parameters.Add("@EndID", SqlDbType.VarChar).Value = _PurchaseEndID
                .Parameters.Add("@BegDate", SqlDbType.DateTime).Value = _PurchaseBegDate
                .Parameters.Add("@EndDate", SqlDbType.DateTime).Value = _PurchaseEndDate
                .Parameters.Add("@SupplierID", SqlDbType.VarChar).Value = _SupplierID
            End With
            sdaPurchase = New SqlDataAdapter(cmdPurchase)
            sdaPurchase.Fill(ds, "spH_SelectPurchaseMaster")
            ' The same command object is reused: its text and parameters are replaced before the
            ' second adapter fills the detail table.
            With cmdPurchase
                .CommandText = "spH_SelectPurchaseDetail"
                .CommandType = CommandType.StoredProcedure
                .Connection = cnn
                .Parameters.Clear()
                .Parameters.Add("@BegID", SqlDbType.VarChar).Value = _PurchaseBegID
                .Parameters.Add("@EndID", SqlDbType.VarChar).Value = _PurchaseEndID
                .Parameters.Add("@BegDate", SqlDbType.DateTime).Value = _PurchaseBegDate
                .Parameters.Add("@EndDate", SqlDbType.DateTime).Value = _PurchaseEndDate
                .Parameters.Add("@SupplierID", SqlDbType.VarChar).Value = _SupplierID
            End With
            sdaPurchase = New SqlDataAdapter(cmdPurchase)
            sdaPurchase.Fill(ds, "spH_SelectPurchaseDetail")

            dvPurchaseMater = ds.Tables("spH_SelectPurchaseMaster").DefaultView
            dvPurchaseDetail = ds.Tables("spH_SelectPurchaseDetail").DefaultView

            Dim PurchaseID As String = ""

            Dim cnn1 As New SqlConnection(_HyperWebString)
            Dim cmd1 As New SqlCommand
            Dim ds1 As New DataSet
            Dim i, j As Integer
            cmd1.CommandType = CommandType.Text
            cnn1.Open()
            For i = 0 To dvPurchaseMater.Count - 1
                PurchaseID = CStr(dvPurchaseMater(i)("PurchaseID"))
                ' Doubling single quotes keeps the filter literal valid. For example, the ID A'1
                ' becomes the filter PurchaseID = 'A''1'.
                dvPurchaseDetail.RowFilter = "PurchaseID = '" & Replace(PurchaseID, "'", "''") & "'"
                ' A purchase with no detail rows is skipped and writes nothing.
                If dvPurchaseDetail.Count >= 1 Then
                    sqlC.Remove(0, sqlC.Length)
                    sqlC.Append("Select * FROM ChangeMaster WHERE ChangeID = @ChangeID")
                    cmd1.CommandText = sqlC.ToString
                    cmd1.Connection = cnn1
                    cmd1.Parameters.Clear()
                    cmd1.Parameters.Add("@ChangeID", SqlDbType.VarChar).Value = PurchaseID
                    ' ExecuteScalar returns Nothing when the query finds no row, so a purchase
                    ' already copied to ChangeMaster is skipped. This makes a rerun over the same
                    ' range add nothing twice.
                    If cmd1.ExecuteScalar Is Nothing Then
                        sqlC.Remove(0, sqlC.Length)
                        sqlC.Append("INSERT INTO ChangeMaster (ChangeID,ChangeDate,Description) ")
                        sqlC.Append("VALUES (@ChangeID , @ChangeDate, @Description ) ")
                        cmd1.CommandText = sqlC.ToString
                        cmd1.Connection = cnn1
                        With cmd1.Parameters
                            .Clear()
                            .Add("@ChangeID", SqlDbType.VarChar).Value = PurchaseID
                            .Add("@ChangeDate", SqlDbType.DateTime).Value = dvPurchaseMater(i)("PurchaseDate")
                            .Add("@Description", SqlDbType.VarChar).Value = "【QBoss轉檔】"
                        End With
                        ' Only master inserts are counted; the detail inserts below are not added
                        ' to the result.
                        RowsAffected += cmd1.ExecuteNonQuery
                        For j = 0 To dvPurchaseDetail.Count - 1
                            sqlC.Remove(0, sqlC.Length)
                            sqlC.Append("INSERT INTO ChangeDetail (ChangeID,ProductID,ChangeQuantity,ChangeAmount,ItemSpec) ")
                            sqlC.Append("VALUES (@ChangeID,@ProductID,@ChangeQuantity,@ChangeAmount,@ItemSpec ) ")
                            cmd1.CommandText = sqlC.ToString
                            With cmd1.Parameters
                                .Clear()
                                .Add("@ChangeID", SqlDbType.VarChar).Value = PurchaseID
                                .Add("@ProductID", SqlDbType.VarChar).Value = dvPurchaseDetail(j)("HProductID")
                                .Add("@ChangeQuantity", SqlDbType.VarChar).Value = dvPurchaseDetail(j)("PurchaseQuantity")
                                .Add("@ChangeAmount", SqlDbType.VarChar).Value = dvPurchaseDetail(j)("PurchaseAmount")
                                .Add("@ItemSpec", SqlDbType.VarChar).Value = dvPurchaseDetail(j)("HItemSpec")
                            End With
                            cmd1.ExecuteNonQuery()
                        Next
                    End If
                End If
            Next
            cnn1.Close()
            cnn.Close()
        Catch ex As Exception
            ' There is no transaction, so rows written before the error remain in the web
            ' database.
            RowsAffected = -1
        End Try
        Return RowsAffected
    End Function

#Region "2010/06/29 替代方案"
    ''' <summary>
    ''' Pulls web orders in the order number and date range into DeliveryMaster and DeliveryDetail
    ''' rows in the ConnectionString database. It creates customers as needed and returns the number
    ''' of delivery masters added, or -1 once any order fails.
    ''' </summary>
    Function ShiftOrder() As Integer
        Dim i, j, RowsAffected As Integer
        Dim cnn1 As New SqlConnection(_HyperWebString)
        Dim cmd1 As New SqlCommand
        Dim sda1 As New SqlDataAdapter()
        Dim ds1 As New DataSet
        Dim sqlC As New StringBuilder
        Dim dvOrderMaster As DataView, dvOrderDetail As DataView


        RowsAffected = 0
        cnn1.Open()

        ' Get Order
        sqlC.Remove(0, sqlC.Length)
        sqlC.Append("SELECT * FROM [Order] ")
        sqlC.Append("WHERE [Order_id]>=@BegID And [Order_id]<=@EndID ")
        sqlC.Append("And [Order_date]>=@BegDate And [Order_Date]<@EndDate ")
        sqlC.Append("ORDER BY [Order_id] ")
        sda1 = New SqlDataAdapter(sqlC.ToString, cnn1)
        ' Each new adapter has a fresh SelectCommand, so the four shared parameters are added
        ' again for each query.
        SetCmd_ShiftOrder(sda1.SelectCommand)
        sda1.Fill(ds1, "Order")
        dvOrderMaster = ds1.Tables("Order").DefaultView

        ' When no order matches, the method returns 0 without opening the second database.
        If dvOrderMaster.Count >= 1 Then
            ' Get Order Detail
            sqlC.Remove(0, sqlC.Length)
            sqlC.Append("SELECT [Order_Detail].Order_ID,itemNo,Cost,num,ItemSpec ")
            sqlC.Append("FROM [Order_Detail] INNER JOIN [Order] ON [Order_Detail].Order_ID=[Order].Order_ID ")
            sqlC.Append("WHERE [Order].[Order_id]>=@BegID And [Order].[Order_id]<=@EndID ")
            sqlC.Append("And [Order_date]>=@BegDate And [Order_Date]<@EndDate ")
            sqlC.Append("Order BY [Order_Detail].Order_ID,[Order_Detail].autonum ")
            sda1 = New SqlDataAdapter(sqlC.ToString, cnn1)
            SetCmd_ShiftOrder(sda1.SelectCommand)
            sda1.Fill(ds1, "OrderDetail")
            dvOrderDetail = ds1.Tables("OrderDetail").DefaultView

            Dim cnn2 As New SqlConnection(ConnectionString)
            Dim cmd2 As New SqlCommand("spH_CheckCustomerOrderNo", cnn2)
            cmd2.CommandType = CommandType.StoredProcedure

            Dim NewCustomerNo As String = ""
            Dim OrderID As String = ""
            Dim CustomerNo As String = ""
            Dim DeliveryID As String = ""
            Dim ProductID As String = ""
            Dim ItemSpec As String = ""
            Dim DeliverySEQID As Integer = 0
            Dim TotalAmount As Double
            Dim TotalSubTotal As Double
            Dim TotalValueAddTax As Double
            Dim InvNo As String = ""
            Dim UnifyNo As String = ""

            Dim DeliveryOrder As New DeliveryOrder
            Dim GetData As New SBPDAL.GetData
            Dim SelectData As New SBPDAL.SelectData
            Dim dsHyperWeb, dvProduct As DataView
            ' This table maps a web product ID and spec (HProductID, HItemSpec) to a local
            ' ProductID. It is loaded once and then filtered for each detail line.
            dvProduct = SelectData.CreateDataSet("HProductID").Tables(0).DefaultView
            Dim ds4 As DataSet
            Dim Utility As New Utility   '計算稅額
            Dim dSalesAmount, dSalesTax As Double
            Dim dUnitPrice As Double
            TotalSubTotal = 0
            TotalValueAddTax = 0
            TotalAmount = 0
            dSalesAmount = 0
            dSalesTax = 0
            dUnitPrice = 0
            ' Every branch below sets the invoice type again for each order, so this initial value
            ' never carries over from one order to the next.
            Dim iInvoice As String = "31"
            Dim cmd3 As New SqlCommand
            cmd3.CommandType = CommandType.StoredProcedure
            cmd3.Connection = cnn2
            cnn2.Open()

            ' Get OrderDetail
            For i = 0 To dvOrderMaster.Count - 1
                OrderID = CStr(dvOrderMaster(i)("Order_ID")).Trim
                cmd2.Parameters.Clear()
                cmd2.Parameters.Add("@CustomerOrderNo", SqlDbType.VarChar).Value = OrderID
                ' A non-Nothing result means the order number already exists in the target
                ' database, so that order is skipped.
                If cmd2.ExecuteScalar IsNot Nothing Then
                    '沒寫入DeliveryMaster及已作廢....不處理
                Else
                    ' The order date, formatted as a short date, both seeds the new DeliveryID and
                    ' is stored as the DeliveryDate.
                    NewCustomerNo = Format(CDate(dvOrderMaster(i)("Order_date")), "short date")
                    DeliveryID = DeliveryOrder.AddDeliveryID(NewCustomerNo)
                    UnifyNo = (CStr(dvOrderMaster(i)("company_no"))).Trim

                    ' Reset for each order. An order with a blank company_no keeps an empty
                    ' CustomerNo.
                    CustomerNo = ""
                    If UnifyNo <> "" Then
                        '抓統一編號(客戶)
                        ds4 = New DataSet
                        ds4 = GetData.GetCustomerData2(UnifyNo)
                        If ds4.Tables(0).Rows.Count >= 1 Then
                            '有資料
                            CustomerNo = (CStr(ds4.Tables(0).Rows(0)("CustomerID"))).Trim
                        Else
                            '沒資料.....新增客戶檔
                            CustomerNo = AddNewCustomer(cnn2, dvOrderMaster(i)("company_no").ToString, dvOrderMaster(i)("company_name").ToString, dvOrderMaster(i)("order_name").ToString, dvOrderMaster(i)("order_phone").ToString, dvOrderMaster(i)("order_mobile").ToString, dvOrderMaster(i)("send_address").ToString)
                        End If
                    End If

                    '新增DeliveryMaster
                    cmd3.CommandText = "spH_AddNewDeliveryMaster"
                    With cmd3.Parameters
                        .Clear()
                        .Add("@DeliveryID", SqlDbType.VarChar).Value = DeliveryID
                        .Add("@DeliveryDate", SqlDbType.DateTime).Value = NewCustomerNo
                        .Add("@CustomerID", SqlDbType.VarChar).Value = CustomerNo
                        .Add("@DeliveryAddress", SqlDbType.VarChar).Value = dvOrderMaster(i)("send_address")
                        .Add("@CustomerOrderNo", SqlDbType.VarChar).Value = OrderID
                        ' Type A uses the order's own pay_order with zero tax. Type B splits tax
                        ' out of pay_total at 5%. Any other type uses pay_order and pay_tax
                        ' unchanged. The Amount is always pay_total.
                        TotalAmount = CDbl(dvOrderMaster(i)("pay_total"))
                        If CStr(dvOrderMaster(i)("invoice")) = "A" Then   '不明發票
                            TotalSubTotal = CDbl(dvOrderMaster(i)("pay_order"))
                            TotalValueAddTax = 0
                            iInvoice = "36"
                        Else
                            If CStr(dvOrderMaster(i)("invoice")) = "B" Then  '今日發票
                                ' Worked example: with pay_total 1050, the subtotal is 1050/1.05 =
                                ' 1000, the tax is 1000*0.05 = 50, and the subtotal is then set to
                                ' 1050-50 = 1000.
                                TotalSubTotal = Utility.RoundValue(TotalAmount / 1.05, 0)
                                TotalValueAddTax = Utility.RoundValue(TotalSubTotal * 0.05, 0)
                                TotalSubTotal = TotalAmount - TotalValueAddTax
                                iInvoice = "32"
                            Else
                                TotalSubTotal = CDbl(dvOrderMaster(i)("pay_order"))
                                TotalValueAddTax = CDbl(dvOrderMaster(i)("pay_tax"))
                                iInvoice = "31"
                            End If
                        End If
                        .Add("@SubTotal", SqlDbType.Decimal).Value = TotalSubTotal
                        .Add("@ValueAddTax", SqlDbType.Decimal).Value = TotalValueAddTax
                        .Add("@Amount", SqlDbType.Decimal).Value = TotalAmount
                        .Add("@InvType", SqlDbType.VarChar).Value = iInvoice
                    End With

                    ' Errors are caught per order, so a failing order marks the result -1 and the
                    ' loop goes on to the next order.
                    Try
                        If cmd3.ExecuteNonQuery >= 1 Then
                            ' An earlier order's error (-1) stays the result.
                            If RowsAffected <> -1 Then RowsAffected += 1
                            ' Restricts the detail view to this order's lines; single quotes are
                            ' doubled the same way as in ShiftPurchase.
                            dvOrderDetail.RowFilter = "Order_ID='" & Replace(OrderID, "'", "''") & "'"
                            DeliverySEQID = 0
                            For j = 0 To dvOrderDetail.Count - 1
                                ProductID = CStr(dvOrderDetail(j)("itemNo"))
                                ItemSpec = CStr(dvOrderDetail(j)("ItemSpec"))
                                'Data from HyperWeb
                                dsHyperWeb = dvProduct
                                dsHyperWeb.RowFilter = "HProductID = '" & Replace(ProductID, "'", "''") & "' And HItemSpec ='" & Replace(ItemSpec, "'", "''") & "'"
                                InvNo = If(dvProduct.Count > 0, CStr(dvProduct(0)("ProductID")), "")
                                ' A line whose web product and spec have no local product is
                                ' skipped, with no detail row written.
                                If InvNo = "" Then
                                    GoTo SkipIt
                                Else
                                    ' The sequence number grows only for lines actually written,
                                    ' so SEQ stays 1, 2, 3 even when lines are skipped.
                                    DeliverySEQID += 1
                                    '新增DeliveryDetail
                                    cmd3.CommandText = "spH_AddNewDeliveryDetail"
                                    With cmd3.Parameters
                                        .Clear()
                                        .Add("@DeliveryID", SqlDbType.VarChar).Value = DeliveryID
                                        .Add("@SEQ", SqlDbType.Int).Value = DeliverySEQID
                                        .Add("@ProductID", SqlDbType.VarChar).Value = InvNo
                                        .Add("@SalesQuantity", SqlDbType.Decimal).Value = dvOrderDetail(j)("num")
                                        If CStr(dvOrderMaster(i)("invoice")) = "A" Then   '不明發票
                                            .Add("@SalesUnitPrice", SqlDbType.Decimal).Value = dvOrderDetail(j)("Cost")
                                            .Add("@SalesAmount", SqlDbType.Decimal).Value = CInt(dvOrderDetail(j)("num")) * CInt(dvOrderDetail(j)("Cost"))
                                        Else
                                            If CStr(dvOrderMaster(i)("invoice")) = "B" Then  '今日發票
                                                dSalesAmount = CDbl(dvOrderDetail(j)("Cost")) * CInt(dvOrderDetail(j)("num"))
                                                ' For type B, each line takes its share of the
                                                ' remaining subtotal, and the totals are reduced
                                                ' afterwards, so the last line absorbs any rounding.
                                                ' Example: subtotal 1000, total 1050, lines of 630
                                                ' (3 units) and 420 (2 units). The first line gets
                                                ' 1000*630/1050 = 600 with a unit price of 200,
                                                ' leaving 400 of 420. The second line gets
                                                ' 400*420/420 = 400 with a unit price of 200.
                                                dSalesTax = Utility.RoundValue(TotalSubTotal * (dSalesAmount / TotalAmount), 0)
                                                dUnitPrice = Utility.RoundValue(dSalesTax / CInt(dvOrderDetail(j)("num")), 0)
                                                .Add("@SalesUnitPrice", SqlDbType.Decimal).Value = dUnitPrice
                                                .Add("@SalesAmount", SqlDbType.Decimal).Value = dSalesTax
                                                ' These running totals change only after the master
                                                ' row has been written, so the master keeps the
                                                ' original figures.
                                                TotalAmount = TotalAmount - dSalesAmount
                                                TotalSubTotal = TotalSubTotal - dSalesTax
                                            Else
                                                .Add("@SalesUnitPrice", SqlDbType.Decimal).Value = dvOrderDetail(j)("Cost")
                                                .Add("@SalesAmount", SqlDbType.Decimal).Value = CInt(dvOrderDetail(j)("num")) * CInt(dvOrderDetail(j)("Cost"))
                                            End If
                                        End If
                                    End With
                                    ' Inside the Try that covers this order, so a failed detail
                                    ' insert marks the result -1, and detail rows already written
                                    ' for that order stay.
                                    cmd3.ExecuteNonQuery()
                                End If
SkipIt:
                            Next
                        End If
                    Catch ex As Exception
                        RowsAffected = -1
                    End Try
                End If
            Next
            cnn2.Close()
        End If

        cnn1.Close()
        Return RowsAffected
    End Function
#End Region

    ''' <summary>
    ''' Reads web inventory rows in the second product range, with an optional spec filter, and adds
    ''' each row as a new product in the ConnectionString database through spH_AddNewProduct. It
    ''' returns the count added, or -1 at the first failure.
    ''' </summary>
    Function ShiftHyperWebItem() As Integer
        Dim cnn As New SqlConnection(_HyperWebString)
        Dim sqlC As New StringBuilder
        Dim ds As New DataSet
        Dim rowsAffected As Integer
        cnn.Open()
        sqlC.Remove(0, sqlC.Length)
        sqlC.Append("SELECT ProductINV.ProductID,Product.item,ProductINV.ItemSpec,ProductINV.Quantity, ")
        sqlC.Append("Product.cost,Product.sell ")
        sqlC.Append("From ProductINV INNER JOIN Product ON ProductINV.ProductID = Product.itemno ")
        sqlC.Append("Where ProductINV.ProductID >=@BegID And ProductINV.ProductID<=@EndID ")
        ' The spec condition is added only when a spec was set; otherwise every spec in the ID
        ' range is returned.
        If _HItemSpec2 <> "" Then
            sqlC.Append("And ProductINV.ItemSpec = @ItemSpec ")
        End If
        sqlC.Append("Order by ProductINV.ProductID ")
        Dim sda As New SqlDataAdapter(sqlC.ToString, cnn)
        With sda.SelectCommand.Parameters
            .Add("@BegID", SqlDbType.VarChar).Value = _HProductBegID2
            .Add("@EndID", SqlDbType.VarChar).Value = _HProductEndID2
            .Add("@ItemSpec", SqlDbType.VarChar).Value = _HItemSpec2
        End With
        sda.Fill(ds, "HyperWebItem")
        Dim dv As DataView = ds.Tables("HyperWebItem").DefaultView
        Dim ID() As String, i As Integer
        Dim ProductID, ItemSpec As String
        If dv.Count >= 1 Then
            Dim objProduct As New Product
            ProductID = ""
            ItemSpec = ""
            Dim cnn1 As New SqlConnection(ConnectionString)
            Dim cmd1 As New SqlCommand("spH_AddNewProduct", cnn1)
            cmd1.CommandType = CommandType.StoredProcedure
            cnn1.Open()
            For i = 0 To dv.Count - 1
                ProductID = CStr(dv(i)("ProductID"))
                ItemSpec = CStr(dv(i)("ItemSpec"))
                ' A fresh local ID is generated for every row, so two specs of one web product
                ' become two separate products.
                ID = objProduct.AddProductID("SYS")
                With cmd1.Parameters
                    .Clear()
                    .Add("@ProductID", SqlDbType.VarChar).Value = ID(0)
                    .Add("@item", SqlDbType.VarChar).Value = dv(i)("item")
                    .Add("@HProductID", SqlDbType.VarChar).Value = ProductID
                    .Add("@HItemSpec", SqlDbType.VarChar).Value = ItemSpec
                    .Add("@Quantity", SqlDbType.Decimal).Value = dv(i)("Quantity")
                    .Add("@sell", SqlDbType.Decimal).Value = dv(i)("sell")
                End With
                Try
                    If cmd1.ExecuteNonQuery >= 1 Then
                        rowsAffected += 1
                    End If
                Catch ex As Exception
                    ' The first failure closes both connections and returns -1 at once; products
                    ' added before it stay, and later rows are not tried.
                    rowsAffected = -1
                    cnn1.Close()
                    cnn.Close()
                    Return rowsAffected
                End Try
            Next
            cnn1.Close()
        End If
        cnn.Close()
        Return rowsAffected
    End Function

    ''' <summary>
    ''' Runs spH_AddNewCustomer on the caller's connection, which must already be open. It returns
    ''' the company number itself as the customer number when a row was affected, or an empty string
    ''' otherwise.
    ''' </summary>
    Private Function AddNewCustomer(ByVal cnn As SqlConnection, ByVal UnifyNo As String, ByVal company_name As String, ByVal order_name As String, ByVal order_phone As String, ByVal order_mobile As String, ByVal send_address As String) As String
        Dim cmd As New SqlCommand("spH_AddNewCustomer", cnn)
        cmd.CommandType = CommandType.StoredProcedure


        With cmd.Parameters
            .Add("@UnifyNo", SqlDbType.VarChar).Value = UnifyNo
            .Add("@company_name", SqlDbType.VarChar).Value = company_name
            .Add("@order_name", SqlDbType.VarChar).Value = order_name
            .Add("@order_phone", SqlDbType.VarChar).Value = order_phone
            .Add("@order_mobile", SqlDbType.VarChar).Value = order_mobile
            .Add("@send_address", SqlDbType.VarChar).Value = send_address
        End With


        If cmd.ExecuteNonQuery >= 1 Then
            Return UnifyNo
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Adds the four order-range parameters shared by both ShiftOrder queries. The ID parameters
    ''' have a declared size of 11.
    ''' </summary>
    Private Sub SetCmd_ShiftOrder(ByVal cmd As SqlCommand)
        With cmd.Parameters
            .Add("@BegID", SqlDbType.VarChar, 11).Value = _OrderBegNo
            .Add("@EndID", SqlDbType.VarChar, 11).Value = _OrderEndNo
            .Add("@BegDate", SqlDbType.DateTime).Value = _OrderBegDate
            .Add("@EndDate", SqlDbType.DateTime).Value = _OrderEndDate
        End With
    End Sub

End Class
