' Builds delivery report data by assembling a SQL SELECT for the requested report name, binding
' filter values held in fields, and filling a DataSet. Callers set the filter properties, then
' call CreateDataSet. Most setters store the value as given, while the date setters normalise it
' and may query sp_GetDeliveryDate for the earliest or latest delivery date. In the detail and
' per-product summary reports each filter adds its WHERE condition only when its field is
' non-empty, and AddSelectCommand_parm then binds every parameter whether or not the SQL names it.
' Fields keep their values between calls, so a filter set once stays active for later reports on
' the same instance.
Imports System.Configuration.ConfigurationSettings
Imports System.Text

Public Class DeliveryReport
    Inherits SBPDAL.DataObject

    ''' <summary>
    ''' Created anew in each CreateDataSet call, so it holds the most recent report's command
    ''' afterwards.
    ''' </summary>
    Private sdaDeliveryReport As SqlClient.SqlDataAdapter
    Private mstrBegID As String = ""
    ''' <summary>
    ''' With no EndID set, the bound is Chr(255) alone, a high character, so IDs starting with
    ''' ordinary characters fall below it.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    Private mstrBegDate As String = "1911/1/1"
    ''' <summary>
    ''' The default 9999/12/31 fits the DateTime parameter these dates are bound to, whose range
    ''' runs from 1753 to 9999.
    ''' </summary>
    Private mstrEndDate As String = "9999/12/31"
    Private mstrDeliveryProperty As String = ""
    ''' <summary>
    ''' These filters start empty, and an empty value leaves its condition out of the SQL.
    ''' </summary>
    Private mstrBegInv As String = ""
    Private mstrEndInv As String = ""
    Private mstrBegInvDate As String = ""
    Private mstrEndInvDate As String = ""
    Private mstrCustomerName As String = ""
    Private mstrNotes As String = ""
    Private mstrBegProductID As String = ""
    Private mstrEndProductID As String = ""
    Private objUti As New Utility

    ''' <summary>
    ''' 記錄起值
    ''' </summary>
    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property

    ''' <summary>
    ''' 記錄止值
    ''' </summary>
    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' The Chr(255) suffix makes the bound sort after IDs that begin with the typed text,
            ' so end "D100" still admits "D100A".
            mstrEndID = Value & Chr(255)
        End Set
    End Property
    ''' <summary>
    '''  記錄開始日期
    ''' </summary>
    Public Property BegDate() As String
        Get
            Return mstrBegDate
        End Get
        Set(ByVal BegDate As String)
            ' IIf evaluates both arguments, so sp_GetDeliveryDate runs on every set, even when
            ' BegDate is already a date.
            mstrBegDate = CStr(IIf(IsDate(BegDate), BegDate, RunStoreProcedure("Min")))

            ' When neither the input nor the lookup yields a date, the bound falls back to
            ' 1911/01/01 before formatting.
            If Not IsDate(mstrBegDate) Then
                mstrBegDate = "1911/01/01"
            End If

            mstrBegDate = objUti.FormatDateString(mstrBegDate)

        End Set
    End Property

    ''' <summary>
    ''' 記録結束日期
    ''' </summary>
    Public Property EndDate() As String
        Get
            Return mstrEndDate
        End Get
        Set(ByVal EndDate As String)
            ' Mirrors BegDate using the Max lookup; the fallback is 9999/12/31, matching the
            ' field's default.
            mstrEndDate = CStr(IIf(IsDate(EndDate), EndDate, RunStoreProcedure("Max")))
            If Not IsDate(mstrEndDate) Then
                mstrEndDate = "9999/12/31"
            End If

            mstrEndDate = objUti.FormatDateString(mstrEndDate)
        End Set
    End Property

    ''' <summary>
    ''' 送貨單展式
    ''' </summary>
    Public WriteOnly Property DeliveryProperty() As String
        Set(ByVal Value As String)
            mstrDeliveryProperty = Value
        End Set
    End Property

    ''' <summary>
    ''' 開始發票編號
    ''' </summary>
    Public WriteOnly Property BegInv() As String
        Set(ByVal Value As String)
            mstrBegInv = Value
        End Set
    End Property

    ''' <summary>
    ''' 結束發票號碼
    ''' </summary>
    Public WriteOnly Property EndInv() As String
        Set(ByVal Value As String)
            mstrEndInv = Value
        End Set
    End Property

    ''' <summary>
    ''' 開始發票日期
    ''' </summary>
    Public WriteOnly Property BegInvDate() As String
        Set(ByVal Value As String)
            ' Any call, even with blank input, stores a non-empty value ("1911/1/1" for a
            ' non-date). That turns on the invoice-date condition in CreateDataSet.
            mstrBegInvDate = IIf(IsDate(Value), Value, "1911/1/1").ToString
            mstrBegInvDate = Format(mstrBegInvDate, "Short Date")
        End Set
    End Property

    ''' <summary>
    ''' 結束發票日期
    ''' </summary>
    Public WriteOnly Property EndInvDate() As String
        Set(ByVal Value As String)
            ' Like BegInvDate, a non-date input becomes "9999/12/31", so calling this setter
            ' always enables the upper invoice-date condition.
            mstrEndInvDate = IIf(IsDate(Value), Value, "9999/12/31").ToString
            mstrEndInvDate = Format(mstrEndInvDate, "Short Date")
        End Set
    End Property
    Public WriteOnly Property CustomerName() As String
        Set(ByVal Value As String)
            mstrCustomerName = Value
        End Set
    End Property

    ''' <summary>
    ''' 開始產品編號
    ''' </summary>
    Public WriteOnly Property BegProductID() As String
        Set(ByVal Value As String)
            mstrBegProductID = Value
        End Set
    End Property

    ''' <summary>
    ''' 備注
    ''' </summary>
    Public WriteOnly Property Notes() As String
        Set(ByVal Value As String)
            mstrNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' 結束產品編號
    ''' </summary>
    Public WriteOnly Property EndProductID() As String
        Set(ByVal Value As String)
            ' Because Chr(255) is always appended, setting this to "" still leaves a non-empty
            ' bound, so the product condition is added anyway.
            mstrEndProductID = Value & Chr(255)
        End Set
    End Property
    ''' <summary>
    ''' Builds and fills one table for strReportName, named by strSQLTableName, which is the name
    ''' the caller finds in the result. An unknown report name leaves the SQL empty, so the fill
    ''' fails and the error reaches the caller.
    ''' </summary>
    Public Function CreateDataSet(ByVal strReportName As String) As DataSet
        ' 生成送貨單基本資料Dataset
        Dim cnnConnection As SqlClient.SqlConnection
        Dim strSQLTableName As String
        Dim dtsResult As New DataSet
        Dim sbSQL As New StringBuilder
        Dim ErrorContents As Exception

        Try

            cnnConnection = New SqlClient.SqlConnection(ConnectionString)
            cnnConnection.Open()
            '-----Id-----
            Select Case strReportName
                ' Detail report: one row per delivery line, joined to product, customer and
                ' salesman. Customer and salesman use outer joins, so deliveries with no matching
                ' customer or salesman still appear.
                Case "DeliveryReport", "DL210", "DL250", "DL350"

                    strSQLTableName = "DeliveryMaster"
                    sbSQL.Append("SELECT DeliveryDetail.SEQ, DeliveryDetail.ProductID, Product.ProductName, ")
                    sbSQL.Append("DeliveryDetail.SalesQuantity, DeliveryDetail.SalesUnitPrice, ")
                    sbSQL.Append("DeliveryDetail.SalesAmount, DeliveryDetail.Notes AS DetailNotes, ")
                    sbSQL.Append("SalesMan.ChineseName, Customer.CustomerName, Customer.CustomerAttribName, ")
                    sbSQL.Append("Customer.InvoiceNo AS UnifyNo, Customer.ContactMan1, Customer.ContactPhone1, ")
                    sbSQL.Append("Customer.Fax, Customer.CustomerAddress, Customer.InvoiceAddress, ")
                    sbSQL.Append("DeliveryMaster.DeliveryID, DeliveryMaster.DeliveryDate, ")
                    sbSQL.Append("DeliveryMaster.CustomerID, DeliveryMaster.SalesManID, ")
                    sbSQL.Append("DeliveryMaster.DeliveryProperty, DeliveryMaster.DeliveryAddress, ")
                    sbSQL.Append("DeliveryMaster.InvoiceNo, DeliveryMaster.InvoiceDate, ")
                    sbSQL.Append("DeliveryMaster.CustomerOrderNo, DeliveryMaster.SubTotal, ")
                    sbSQL.Append("DeliveryMaster.ValueAddTax, DeliveryMaster.Amount, ")
                    sbSQL.Append("DeliveryMaster.AccountReceivable, DeliveryMaster.Received, ")
                    sbSQL.Append("DeliveryMaster.LimitDate, DeliveryMaster.VoucID, ")
                    sbSQL.Append("DeliveryMaster.TaxType, DeliveryMaster.UserNo, ")
                    sbSQL.Append("DeliveryMaster.ModUser, DeliveryMaster.Notes, ")
                    sbSQL.Append("Product.Unit,DeliveryDetail.DiscountRate ")

                    sbSQL.Append("FROM DeliveryMaster ")
                    sbSQL.Append("INNER JOIN DeliveryDetail ON DeliveryMaster.DeliveryID = DeliveryDetail.DeliveryID ")

                    sbSQL.Append("INNER JOIN Product ON DeliveryDetail.ProductID = Product.ProductID ")
                    sbSQL.Append("LEFT OUTER JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID ")
                    sbSQL.Append("LEFT OUTER JOIN SalesMan ON DeliveryMaster.SalesManID = SalesMan.SalesManID ")
                    sbSQL.Append("WHERE DeliveryMaster.DeliveryID>=@BegID and DeliveryMaster.DeliveryID<=@EndID ")

                    ' mstrBegDate is never empty by default or after its setter, so in practice
                    ' the delivery-date conditions are always present.
                    If mstrBegDate <> "" Then
                        sbSQL.Append("And DeliveryDate>=@BegDate ")
                    End If

                    If mstrEndDate <> "" Then sbSQL.Append("And DeliveryDate<=@EndDate ")

                    If mstrDeliveryProperty <> "" Then sbSQL.Append("And DeliveryProperty = @DeliveryProperty ")

                    ' The LIKE pattern is bound with % on both sides, so "ABC" matches any
                    ' attribute name containing ABC.
                    If mstrCustomerName <> "" Then sbSQL.Append("And Customer.CustomerAttribName LIKE @CustomerName ")

                    If mstrBegInv <> "" Then sbSQL.Append("And DeliveryMaster.InvoiceNo>=@BegInv ")
                    If mstrEndInv <> "" Then sbSQL.Append("And DeliveryMaster.InvoiceNo<=@EndInv ")

                    ' The invoice date conditions apply once the caller sets a range; rows with a
                    ' NULL InvoiceDate then fall out of this report.
                    If mstrBegInvDate <> "" Then sbSQL.Append("And DeliveryMaster.InvoiceDate >=@BegInvDate ")
                    If mstrEndInvDate <> "" Then sbSQL.Append("And DeliveryMaster.InvoiceDate<=@EndInvDate ")

                    If mstrBegProductID <> "" Then sbSQL.Append("And DeliveryDetail.ProductID>=@BegProductID ")

                    If mstrEndProductID <> "" Then sbSQL.Append("And DeliveryDetail.ProductID<=@EndProductID ")

                    ' Only DL210 applies the notes filter. It keeps whole deliveries that have at
                    ' least one detail line whose notes match, so other lines of the same delivery
                    ' are kept too.
                    If strReportName = "DL210" AndAlso mstrNotes <> "" Then sbSQL.Append("And  DeliveryMaster.DeliveryID IN (Select deliverydetail.DeliveryID From deliverydetail WHERE  DeliveryDetail.Notes LIKE  @Notes ) ")

                Case "DL220", "DL320"
                    '依客戶編號和產品編號匯總
                    strSQLTableName = "DL220"

                    ' Sums each customer and product pair, splitting property '1' into the SA
                    ' columns and '2' into the SR columns. A detail row with any other property
                    ' adds 0 to all four.
                    sbSQL.Append("SELECT M.CustomerID, R.CustomerAttribName, D.ProductID, ")
                    sbSQL.Append("P.ProductName, ")
                    sbSQL.Append("SUM(CASE M.DeliveryProperty WHEN '1' THEN D.SalesQuantity ELSE 0 END) AS SAQty, ")
                    sbSQL.Append("SUM(CASE M.DeliveryProperty WHEN '1' THEN D.SalesAmount ELSE 0 END) AS SAAmount, ")
                    sbSQL.Append("SUM(CASE M.DeliveryProperty WHEN '2' THEN D.SalesQuantity ELSE 0 END) AS SRQty, ")
                    sbSQL.Append("SUM(CASE M.DeliveryProperty WHEN '2' THEN D.SalesAmount ELSE 0 END) AS SRAmount ")
                    ' Inner joins here drop deliveries whose customer or product has no matching
                    ' row, unlike the detail report.
                    sbSQL.Append("FROM DeliveryMaster M INNER JOIN DeliveryDetail D ON M.DeliveryID = D.DeliveryID ")
                    sbSQL.Append("INNER JOIN Customer R ON M.CustomerID = R.CustomerID ")
                    sbSQL.Append("INNER JOIN Product P ON D.ProductID = P.ProductID ")
                    sbSQL.Append("WHERE M.DeliveryID>=@BegID And M.DeliveryID<=@EndID ")
                    If mstrBegDate <> "" Then sbSQL.Append("And M.DeliveryDate >= @BegDate ")
                    If mstrEndDate <> "" Then sbSQL.Append("And M.DeliveryDate <= @EndDate ")
                    If mstrBegProductID <> "" Then sbSQL.Append("And D.ProductID>=@BegProductID ")
                    If mstrEndProductID <> "" Then sbSQL.Append("And D.ProductID<=@EndProductID ")
                    If mstrDeliveryProperty <> "" Then sbSQL.Append("And M.DeliveryProperty = @DeliveryProperty ")
                    If mstrCustomerName <> "" Then sbSQL.Append("And R.CustomerAttribName LIKE @CustomerName ")
                    sbSQL.Append("GROUP BY M.CustomerID, R.CustomerAttribName, D.ProductID, P.ProductName")

                Case "DL230"
                    '客戶排行榜
                    '產生資料
                    strSQLTableName = "DL230"
                    sbSQL.Append("SELECT M.CustomerID, R.CustomerAttribName, ")
                    ' Nets each customer's lines: property '1' counts positive and any other
                    ' property counts negative. For example, a sale of 100 and a return of 30 give
                    ' SalesAmount 70.
                    sbSQL.Append("SUM(CASE M.DeliveryProperty WHEN '1' THEN D.SalesQuantity ELSE D.SalesQuantity * - 1 END) ")
                    sbSQL.Append("AS SalesQuantity, SUM(CASE M.DeliveryProperty WHEN '1' THEN D.SalesAmount ELSE D.SalesAmount * - 1 END) ")
                    sbSQL.Append("AS SalesAmount ")
                    sbSQL.Append("FROM Customer R INNER JOIN DeliveryMaster M ON R.CustomerID = M.CustomerID INNER JOIN ")
                    sbSQL.Append("DeliveryDetail D ON M.DeliveryID = D.DeliveryID ")
                    ' Ranking filters only by delivery date; ID, product, customer and property
                    ' fields are bound but not referenced.
                    sbSQL.Append("WHERE (M.DeliveryDate >= @BegDate) AND (M.DeliveryDate <= @EndDate) ")
                    ' Sorts customers by net amount, largest first.
                    sbSQL.Append("GROUP BY R.CustomerAttribName, M.CustomerID ORDER BY SUM(CASE M.DeliveryProperty WHEN '1' THEN D.SalesAmount ")
                    sbSQL.Append("ELSE D.SalesAmount * - 1 END) DESC ")


                Case "DL240"

                    strSQLTableName = "DeliveryMaster"

                    ' Master rows only, with every DeliveryMaster column plus the customer name,
                    ' filtered by delivery date.
                    sbSQL.Append("SELECT DeliveryMaster.* , Customer.CustomerAttribName ")
                    sbSQL.Append("FROM DeliveryMaster LEFT OUTER JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID ")
                    sbSQL.Append("WHERE DeliveryMaster.DeliveryDate>=@BegDate And DeliveryMaster.DeliveryDate<=@EndDate ")

            End Select

            sdaDeliveryReport = New SqlClient.SqlDataAdapter(sbSQL.ToString, cnnConnection)

            ' Parameters are bound after the SQL text is fixed, so they must match the names used
            ' in the appended conditions.
            AddSelectCommand_parm(sdaDeliveryReport.SelectCommand)

            ' The result table name comes from the case chosen above; DL240 shares
            ' "DeliveryMaster" with the detail report.
            sdaDeliveryReport.Fill(dtsResult, strSQLTableName)

        Catch ErrorContents

        End Try

        ' Runs after both success and caught failure, so the connection closes before any error is
        ' rethrown.
        cnnConnection.Close()
        ' Throw with the variable restarts the exception's stack trace at this line.
        If Not ErrorContents Is Nothing Then Throw ErrorContents
        Return dtsResult

    End Function
#Region "Select command parameters"
    ''' <summary>
    ''' Adds all thirteen parameters to every command whether or not the SQL names them;
    ''' unreferenced ones are sent but unused.
    ''' </summary>
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlClient.SqlCommand)
        With cmd
            .Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@BegID", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 10)
            .Parameters.Add("@DeliveryProperty", SqlDbType.VarChar, 1)
            .Parameters.Add("@CustomerName", SqlDbType.NVarChar, 12)
            .Parameters.Add("@BegInv", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndInv", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@BegProductID", SqlDbType.VarChar, 20)
            .Parameters.Add("@EndProductID", SqlDbType.VarChar, 20)
            .Parameters.Add("@Notes", SqlDbType.VarChar, 100)

            .Parameters.Item("@BegDate").Value = mstrBegDate
            .Parameters.Item("@EndDate").Value = mstrEndDate
            .Parameters.Item("@BegID").Value = mstrBegID
            .Parameters.Item("@EndID").Value = mstrEndID
            .Parameters.Item("@DeliveryProperty").Value = mstrDeliveryProperty
            ' Wraps the name in % for a contains match; an empty name gives "%%", which is bound
            ' but left out of the SQL.
            .Parameters.Item("@CustomerName").Value = "%" & mstrCustomerName & "%"
            .Parameters.Item("@BegInv").Value = mstrBegInv
            .Parameters.Item("@EndInv").Value = mstrEndInv
            ' An empty invoice date is sent as DBNull, which happens only when the setter was
            ' never called; the condition is then absent from the SQL.
            .Parameters.Item("@BegInvDate").Value = IIf(mstrBegInvDate = "", DBNull.Value, mstrBegInvDate)
            .Parameters.Item("@EndInvDate").Value = IIf(mstrEndInvDate = "", DBNull.Value, mstrEndInvDate)
            .Parameters.Item("@BegProductID").Value = mstrBegProductID
            .Parameters.Item("@EndProductID").Value = mstrEndProductID
            ' Wrapped in % so the DL210 subquery matches notes containing the text anywhere.
            .Parameters.Item("@Notes").Value = "%" & mstrNotes & "%"
        End With

    End Sub
#End Region

    ''' <summary>
    ''' Opens a separate connection and asks sp_GetDeliveryDate for one value with "Min" or "Max";
    ''' the date setters use this as their fallback bound.
    ''' </summary>
    Private Function RunStoreProcedure(ByVal strMinMax As String) As String

        Dim cmdCMD As New SqlClient.SqlCommand
        Dim cnnGetMinMaxDate As New SqlClient.SqlConnection(ConnectionString)
        Dim CustebeginDate As String
        Dim ErrorContents As Exception
        cnnGetMinMaxDate.Open()

        With cmdCMD
            .Connection = cnnGetMinMaxDate
            .CommandText = "sp_GetDeliveryDate"
            .CommandType = CommandType.StoredProcedure

            .Parameters.Add(New SqlClient.SqlParameter("@MinMax", SqlDbType.VarChar, 10))
            .Parameters("@MinMax").Value = strMinMax

            ' An error while executing is caught and the function returns Nothing. An error while
            ' opening the connection reaches the caller.
            Try
                CustebeginDate = .ExecuteScalar
            Catch ErrorContents
            End Try

        End With
        cnnGetMinMaxDate.Close()

        Return CustebeginDate

    End Function
End Class
