' Builds the data sets behind several purchase reports: it picks a SQL query by report name, fills
' it from SQL Server through a SqlDataAdapter, and returns the filled DataSet. Callers first set
' the filter properties, which store their values in private string fields. CreateDataSet then
' adds a WHERE condition for each filter the chosen report supports, and AddSelectCommand_parm
' copies the same fields into typed parameters. When the purchase-date setters get something that
' is not a date, they call RunStoreProcedure to ask the database for the earliest or latest
' purchase date. Option Strict Off lets Object results, such as ExecuteScalar's, be assigned to
' String variables without a cast.
Option Strict Off
Option Explicit On 

Imports System.Text

Imports System.Data.SqlClient

Imports SBPDAL.DataObject


''' <summary>
''' Uses the inherited ConnectionString for both the report query and the purchase-date lookup.
''' </summary>
Public Class PurchaseReport
    Inherits SBPDAL.DataObject

    ''' <summary>
    ''' Holds the adapter from the latest CreateDataSet call; each call replaces it with a new one.
    ''' </summary>
    Private sdaPurchaseReport As SqlDataAdapter

    ''' <summary>
    ''' An empty start ID and a lone Chr(255) end ID form the default ID range used when neither
    ''' bound is assigned.
    ''' </summary>
    Private mstrBegID As String = ""
    Private mstrEndID As String = Chr(255)
    ''' <summary>
    ''' These default purchase-date bounds stay until BegDate or EndDate is assigned. Because they
    ''' are non-empty, the purchase-date conditions are normally present in every query.
    ''' </summary>
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "9999/12/31"
    ''' <summary>
    ''' An empty string means no filter: CreateDataSet adds the matching condition only after a
    ''' non-empty value has been assigned.
    ''' </summary>
    Private mstrProperty As String = ""
    Private mstrBegInv As String = ""
    Private mstrEndInv As String = ""
    ''' <summary>
    ''' Unlike the purchase-date bounds, the invoice-date bounds start empty, so no invoice-date
    ''' filter applies until a setter runs.
    ''' </summary>
    Private mstrBegInvDate As String = ""
    Private mstrEndInvDate As String = ""
    Private mstrSupplier As String = ""
    Private mstrBegProductID As String = ""
    Private mstrEndProductID As String = ""

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) is appended so the upper bound sorts after IDs that begin with the given
            ' value. For example, EndID = "P100" gives "P100" & Chr(255), so "P1005" still falls
            ' in range under an ordinary character ordering.
            mstrEndID = Value & Chr(255)
        End Set
    End Property

    Public Property BegDate() As String
        Get
            BegDate = mstrBegDate
        End Get
        Set(ByVal Value As String)
            ' IIf evaluates both branches, so RunStoreProcedure("Min") runs on every assignment,
            ' even when Value is a valid date. Its result is kept only when Value is not a date,
            ' so a blank entry becomes the earliest date the stored procedure reports.
            mstrBegDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure("Min")))
            ' If the lookup failed or returned a non-date, a fixed earliest date is used, so the
            ' field never ends up empty.
            If IsDate(mstrBegDate) = False Then mstrBegDate = "1911/01/01"
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property

    Public Property EndDate() As String
        Get
            EndDate = mstrEndDate
        End Get
        Set(ByVal Value As String)
            ' Mirrors BegDate using "Max": the stored procedure always runs, and its latest
            ' purchase date replaces any value that is not a date.
            mstrEndDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure("Max")))
            ' The fixed latest date covers a failed or non-date lookup.
            If IsDate(mstrEndDate) = False Then mstrEndDate = "9999/12/31"
            mstrEndDate = Format(mstrEndDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property PurchaseProperty() As String
        Set(ByVal Value As String)
            mstrProperty = Value
        End Set
    End Property

    Public WriteOnly Property BegInv() As String
        Set(ByVal Value As String)
            mstrBegInv = Value
        End Set
    End Property

    Public WriteOnly Property EndInv() As String
        Set(ByVal Value As String)
            mstrEndInv = Value
        End Set
    End Property

    Public WriteOnly Property BegInvDate() As String
        Set(ByVal Value As String)
            ' A value that is not a date becomes 1911/1/1. Once set, the bound is never empty and
            ' the invoice-date condition applies; only the field's initial empty value leaves that
            ' filter off.
            mstrBegInvDate = IIf(IsDate(Value), Value, "1911/1/1").ToString
            mstrBegInvDate = Format(mstrBegInvDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property EndInvDate() As String
        Set(ByVal Value As String)
            ' Same rule as BegInvDate, with 9999/12/31 as the replacement for a value that is not
            ' a date.
            mstrEndInvDate = IIf(IsDate(Value), Value, "9999/12/31").ToString
            mstrEndInvDate = Format(mstrEndInvDate, "Short Date")
        End Set
    End Property

    Public WriteOnly Property Supplier() As String
        Set(ByVal Value As String)
            ' Matched as a prefix, because AddSelectCommand_parm appends % for the LIKE. For
            ' example, "AB" matches any SupplierAttribName that starts with AB.
            mstrSupplier = Value
        End Set
    End Property

    Public WriteOnly Property BegProductID() As String
        Set(ByVal Value As String)
            mstrBegProductID = Value
        End Set
    End Property

    Public WriteOnly Property EndProductID() As String
        Set(ByVal Value As String)
            mstrEndProductID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each report name selects a query text and the table name the rows are loaded under. A report
    ''' name not listed leaves the command text empty and strTable unset, so the call fails instead
    ''' of returning an empty set.
    ''' </summary>
    Public Function CreateDataSet(ByVal strReportName As String) As DataSet
        Dim dsPurchaseReport As New DataSet
        Dim strConnectionString As String
        Dim strCommand As New StringBuilder
        Dim strTable As String

        strConnectionString = Me.ConnectionString

        Try
            strCommand.Remove(0, strCommand.Length)
            Select Case strReportName
                ' PurchaseBook and PR250 share one detail-level query, giving a row per purchase
                ' line, loaded as PurchaseMaster. The inner join to Product drops lines whose
                ' product is missing, while the left join keeps purchases with no matching
                ' supplier.
                Case "PurchaseBook", "PR250"
                    strTable = "PurchaseMaster"

                    strCommand.Append("SELECT Product.ProductName, PurchaseMaster.PurchaseID, ")
                    strCommand.Append("PurchaseMaster.PurchaseDate, PurchaseMaster.SupplierID, ")
                    strCommand.Append("PurchaseMaster.PurchaseProperty, PurchaseMaster.EmployeeID, ")
                    strCommand.Append("PurchaseMaster.InvoiceNo, PurchaseMaster.InvoiceDate, ")
                    strCommand.Append("PurchaseMaster.SubTotal, PurchaseMaster.ValueAddTax, ")
                    strCommand.Append("PurchaseMaster.Amount, PurchaseMaster.AccountPayable, ")
                    strCommand.Append("PurchaseMaster.Paid, PurchaseMaster.LimitDate, ")
                    strCommand.Append("PurchaseMaster.UserNo, PurchaseMaster.ModUser, ")
                    strCommand.Append("PurchaseMaster.TaxType, PurchaseMaster.Notes, ")
                    strCommand.Append("PurchaseMaster.VoucID, PurchaseDetail.SEQ, ")
                    strCommand.Append("PurchaseDetail.ProductID, PurchaseDetail.PurchaseQuantity, ")
                    strCommand.Append("PurchaseDetail.Unit, PurchaseDetail.PurchaseUnitPrice, ")
                    strCommand.Append("PurchaseDetail.PurchaseAmount,")
                    strCommand.Append("Supplier.SupplierAttribName,PurchaseDetail.DiscountRate FROM PurchaseMaster ")
                    strCommand.Append("INNER JOIN PurchaseDetail ON ")
                    strCommand.Append("PurchaseMaster.PurchaseID = PurchaseDetail.PurchaseID ")
                    strCommand.Append("INNER JOIN Product ON ")
                    strCommand.Append("PurchaseDetail.ProductID = Product.ProductID ")
                    strCommand.Append("LEFT OUTER JOIN Supplier ON ")
                    strCommand.Append("PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    strCommand.Append("WHERE PurchaseMaster.PurchaseID>=@BegPurchaseID  And ")
                    strCommand.Append("PurchaseMaster.PurchaseID<=@EndPurchaseID ")
                    ' PurchaseProperty is compared as text, so '4' and any value that sorts after
                    ' it are excluded from every report here.
                    strCommand.Append("And PurchaseMaster.PurchaseProperty<'4' ")

                    If mstrBegDate <> "" Then
                        strCommand.Append("And PurchaseDate>=@BegPurchaseDate ")
                    End If

                    If mstrEndDate <> "" Then
                        strCommand.Append("And PurchaseDate<=@EndPurchaseDate ")
                    End If

                    If mstrProperty <> "" Then
                        strCommand.Append("And PurchaseProperty = @PurchaseProperty ")
                    End If

                    ' Rows with no supplier have a NULL SupplierAttribName, so they drop out once
                    ' a supplier filter is given, despite the left join.
                    If mstrSupplier <> "" Then
                        strCommand.Append("And Supplier.SupplierAttribName  LIKE @Supplier ")
                    End If

                ' Same line-level shape as PurchaseBook, plus salesman and full supplier details.
                ' Only this report also honours the invoice-number and invoice-date filters.
                Case "PurchaseReport"
                    strTable = "PurchaseMaster"

                    strCommand.Append("SELECT PurchaseDetail.SEQ, ")
                    strCommand.Append("PurchaseDetail.ProductID, PurchaseDetail.PurchaseQuantity, ")
                    strCommand.Append("PurchaseDetail.Unit, PurchaseDetail.PurchaseUnitPrice, ")
                    strCommand.Append("PurchaseDetail.PurchaseAmount, ")
                    strCommand.Append("PurchaseDetail.Notes AS PurchaseDetailNotes, Product.ProductName, ")
                    strCommand.Append("SalesMan.ChineseName, PurchaseMaster.PurchaseID, ")
                    strCommand.Append("PurchaseMaster.PurchaseDate, PurchaseMaster.SupplierID, ")
                    strCommand.Append("PurchaseMaster.PurchaseProperty, PurchaseMaster.EmployeeID, ")
                    strCommand.Append("PurchaseMaster.InvoiceNo, PurchaseMaster.InvoiceDate, ")
                    strCommand.Append("PurchaseMaster.SubTotal, PurchaseMaster.ValueAddTax, ")
                    strCommand.Append("PurchaseMaster.Amount, PurchaseMaster.AccountPayable, ")
                    strCommand.Append("PurchaseMaster.Paid, PurchaseMaster.LimitDate, ")
                    strCommand.Append("PurchaseMaster.UserNo, PurchaseMaster.ModUser, ")
                    strCommand.Append("PurchaseMaster.TaxType, PurchaseMaster.Notes, ")
                    strCommand.Append("PurchaseMaster.VoucID, Supplier.SupplierAttribName, ")
                    strCommand.Append("Supplier.SupplierName, Supplier.InvoiceNo AS UnifyNo, ")
                    strCommand.Append("Supplier.Owner, Supplier.RocID, Supplier.Phone1, ")
                    strCommand.Append("Supplier.Phone2, Supplier.Fax, Supplier.ContactName1, ")
                    strCommand.Append("Supplier.ContactName2, Supplier.CompanyAddress, ")
                    strCommand.Append("Supplier.DeliveryAddress, Supplier.InvoiceAddress, ")
                    strCommand.Append("Supplier.LastPurchaseDate, Supplier.PayDays, ")
                    strCommand.Append("Supplier.Prepaid, SalesMan.SalesManID, ")
                    strCommand.Append("Product.ProductID AS Expr1, PurchaseDetail.PurchaseID AS Expr2, ")
                    strCommand.Append("Supplier.SupplierID AS Expr3 ")
                    strCommand.Append("FROM PurchaseMaster INNER JOIN PurchaseDetail ON ")
                    strCommand.Append("PurchaseMaster.PurchaseID = PurchaseDetail.PurchaseID ")
                    strCommand.Append("INNER JOIN Product ON ")
                    strCommand.Append("PurchaseDetail.ProductID = Product.ProductID ")
                    strCommand.Append("LEFT OUTER JOIN Supplier ON ")
                    strCommand.Append("PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    ' The left join keeps purchases whose EmployeeID has no SalesMan row; their
                    ' salesman columns come back NULL.
                    strCommand.Append("LEFT OUTER JOIN SalesMan ON ")
                    strCommand.Append("PurchaseMaster.EmployeeID = SalesMan.SalesManID ")
                    strCommand.Append("WHERE PurchaseMaster.PurchaseID>=@BegPurchaseID  And ")
                    strCommand.Append("PurchaseMaster.PurchaseID<=@EndPurchaseID ")
                    strCommand.Append("And PurchaseMaster.PurchaseProperty<'4' ")

                    If mstrBegDate <> "" Then
                        strCommand.Append("And PurchaseDate>=@BegPurchaseDate ")
                    End If

                    If mstrEndDate <> "" Then
                        strCommand.Append("And PurchaseDate<=@EndPurchaseDate ")
                    End If

                    If mstrProperty <> "" Then
                        strCommand.Append("And PurchaseProperty = @PurchaseProperty ")
                    End If

                    If mstrSupplier <> "" Then
                        strCommand.Append("And Supplier.SupplierAttribName  LIKE @Supplier ")
                    End If

                    ' Invoice numbers are compared as strings, so "100" sorts before "99".
                    If mstrBegInv <> "" Then
                        strCommand.Append("And PurchaseMaster.InvoiceNo  >= @BegInvNo ")
                    End If

                    If mstrEndInv <> "" Then
                        strCommand.Append("And PurchaseMaster.InvoiceNo  <= @EndInvNo ")
                    End If
                    ' The invoice-date filters likewise apply only once set, and rows with a NULL
                    ' InvoiceDate never match them.
                    If mstrBegInvDate <> "" Then
                        strCommand.Append("And InvoiceDate  >= @BegInvDate ")
                    End If

                    If mstrEndInvDate <> "" Then
                        strCommand.Append("And InvoiceDate  <= @EndInvDate ")
                    End If
                ' PR220 and PR320 total quantity and amount per supplier and product, split by
                ' property: '1' rows feed PAQty and PAAmount, and '2' rows feed PRQty and PRAmount
                ' as negated values. For example, 10 units at '1' and 3 units at '2' for one
                ' product give PAQty 10 and PRQty -3. A '3' row adds 0 to all four sums but still
                ' forms its group.
                Case "PR220", "PR320"
                    strTable = "PR220"

                    strCommand.Append("SELECT PurchaseMaster.SupplierID, Supplier.SupplierAttribName, ")
                    strCommand.Append("PurchaseDetail.ProductID, Product.ProductName, ")
                    strCommand.Append("SUM(CASE PurchaseMaster.PurchaseProperty WHEN '1' THEN ")
                    strCommand.Append("PurchaseQuantity ELSE 0 END) AS PAQty, SUM(CASE ")
                    strCommand.Append("PurchaseMaster.PurchaseProperty WHEN '1' THEN ")
                    strCommand.Append("PurchaseAmount ELSE 0 END) AS PAAmount, SUM(CASE ")
                    strCommand.Append("PurchaseMaster.PurchaseProperty WHEN '2' THEN ")
                    strCommand.Append("PurchaseQuantity * - 1 ELSE 0 END) AS PRQty, SUM(CASE ")
                    strCommand.Append("PurchaseMaster.PurchaseProperty WHEN '2' THEN ")
                    strCommand.Append("PurchaseAmount * - 1 ELSE 0 END) AS PRAmount ")
                    strCommand.Append("FROM PurchaseMaster INNER JOIN PurchaseDetail ON ")
                    strCommand.Append("PurchaseMaster.PurchaseID = PurchaseDetail.PurchaseID ")
                    strCommand.Append("LEFT OUTER JOIN Supplier ON ")
                    strCommand.Append("PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    strCommand.Append("INNER JOIN Product ON ")
                    strCommand.Append("PurchaseDetail.ProductID = Product.ProductID ")
                    strCommand.Append("WHERE PurchaseMaster.PurchaseID>=@BegPurchaseID  And ")
                    strCommand.Append("PurchaseMaster.PurchaseID<=@EndPurchaseID ")
                    strCommand.Append("And PurchaseMaster.PurchaseProperty<'4' ")

                    If mstrBegDate <> "" Then
                        strCommand.Append("And PurchaseDate>=@BegPurchaseDate ")
                    End If

                    If mstrEndDate <> "" Then
                        strCommand.Append("And PurchaseDate<=@EndPurchaseDate ")
                    End If

                    If mstrProperty <> "" Then
                        strCommand.Append("And PurchaseProperty = @PurchaseProperty ")
                    End If

                    If mstrSupplier <> "" Then
                        strCommand.Append("And Supplier.SupplierAttribName  LIKE @Supplier ")
                    End If

                    ' Only these two report names use the product-ID range.
                    If mstrBegProductID <> "" Then
                        strCommand.Append("And PurchaseDetail.ProductID>=@BegProductID ")
                    End If

                    If mstrEndProductID <> "" Then
                        strCommand.Append("And PurchaseDetail.ProductID<=@EndProductID ")
                    End If

                    strCommand.Append("GROUP BY PurchaseMaster.SupplierID, ")
                    strCommand.Append("Supplier.SupplierAttribName, PurchaseDetail.ProductID, ")
                    strCommand.Append("Product.ProductName")
                ' PR230 nets each supplier's lines: '1' adds, and every other property below '4'
                ' subtracts. For example, 500 bought at '1' and 200 at '2' give 300. Only the
                ' purchase-date range filters it; the ID, property and supplier settings are
                ' ignored.
                Case "PR230"
                    strTable = "PR230"

                    strCommand.Append("SELECT M.SupplierID, S.SupplierAttribName, ")
                    strCommand.Append("SUM(CASE M.PurchaseProperty WHEN '1' THEN D.PurchaseQuantity ")
                    strCommand.Append("ELSE D.PurchaseQuantity * - 1 END) AS PurchaseQuantity, ")
                    strCommand.Append("SUM(CASE M.PurchaseProperty WHEN '1' THEN D.PurchaseAmount ")
                    strCommand.Append("ELSE D.PurchaseAmount * - 1 END) AS PurchaseAmount ")
                    ' This inner join to Supplier leaves out purchases whose supplier record is
                    ' missing, unlike the left joins in the other reports.
                    strCommand.Append("FROM PurchaseMaster M INNER JOIN Supplier S ON ")
                    strCommand.Append("M.SupplierID = S.SupplierID INNER JOIN PurchaseDetail D ON ")
                    strCommand.Append("M.PurchaseID = D.PurchaseID ")
                    strCommand.Append("WHERE (M.PurchaseDate >= @BegpurchaseDate) AND ")
                    strCommand.Append("(M.PurchaseDate <= @EndPurchaseDate) ")
                    strCommand.Append("And M.PurchaseProperty<'4' ")
                    ' Sorted by the same net-amount expression, largest first.
                    strCommand.Append("GROUP BY M.SupplierID, S.SupplierAttribName ORDER BY SUM(CASE ")
                    strCommand.Append("M.PurchaseProperty WHEN '1' THEN D.PurchaseAmount ELSE ")
                    strCommand.Append("D.PurchaseAmount * - 1 END) DESC ")
                ' PR240 returns master rows only, one per purchase, filtered by purchase date and
                ' property alone.
                Case "PR240"
                    strTable = "PurchaseMaster"

                    strCommand.Append("SELECT PurchaseMaster.* , Supplier.SupplierAttribName ")
                    strCommand.Append("FROM PurchaseMaster LEFT OUTER JOIN Supplier ON ")
                    strCommand.Append("PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    strCommand.Append("WHERE PurchaseMaster.PurchaseDate>=@BegPurchaseDate And ")
                    strCommand.Append("PurchaseMaster.PurchaseDate <=@EndPurchaseDate ")
                    strCommand.Append("And PurchaseMaster.PurchaseProperty<'4' ")
            End Select

            ' The adapter opens and closes its own connection during Fill.
            sdaPurchaseReport = New SqlDataAdapter(strCommand.ToString, strConnectionString)
            ' Parameters are bound after the text is built. Every parameter is added whatever the
            ' report, so the query text only references the ones it uses.
            AddSelectCommand_parm(sdaPurchaseReport.SelectCommand)
            sdaPurchaseReport.Fill(dsPurchaseReport, strTable)
        Catch importantError As SqlException
            Dim strError As String = importantError.Message
            ' Throw rethrows the SqlException with its original stack trace for the caller.
            Throw
        End Try

        Return dsPurchaseReport

    End Function

    ''' <summary>
    ''' Declares all twelve parameters with fixed types and sizes and fills each from its field. The
    ''' two invoice dates become DBNull when unset; other empty strings are sent as they are, since
    ''' their conditions are absent from the text in that case.
    ''' </summary>
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlCommand)
        With cmd
            .Parameters.Add("@BegPurchaseID", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndPurchaseID", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegPurchaseDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndPurchaseDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@PurchaseProperty", SqlDbType.VarChar, 1)
            .Parameters.Add("@BegInvNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndInvNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@Supplier", SqlDbType.NVarChar, 12)
            .Parameters.Add("@BegProductID", SqlDbType.VarChar, 20)
            .Parameters.Add("@EndProductID", SqlDbType.VarChar, 20)

            .Parameters("@BegPurchaseID").Value = mstrBegID
            ' Carries the Chr(255) suffix, from either the EndID setter or the field default.
            .Parameters("@EndPurchaseID").Value = mstrEndID
            .Parameters("@BegPurchaseDate").Value = mstrBegDate
            .Parameters("@EndPurchaseDate").Value = mstrEndDate
            .Parameters("@PurchaseProperty").Value = mstrProperty
            .Parameters("@BegInvNo").Value = mstrBegInv
            .Parameters("@EndInvNo").Value = mstrEndInv
            .Parameters("@BegInvDate").Value = IIf(mstrBegInvDate = "", DBNull.Value, mstrBegInvDate)
            .Parameters("@EndInvDate").Value = IIf(mstrEndInvDate = "", DBNull.Value, mstrEndInvDate)
            ' The trailing % turns the supplier value into a prefix pattern. With no supplier set
            ' it is just %, which no query text references then.
            .Parameters("@Supplier").Value = mstrSupplier & "%"
            .Parameters("@BegProductID").Value = mstrBegProductID
            .Parameters("@EndProductID").Value = mstrEndProductID
        End With
    End Sub

    Private Function RunStoreProcedure(ByVal strMinMax As String) As String
        Dim cmdGetSales As New SqlCommand
        Dim connection As New SqlConnection(Me.ConnectionString)
        Dim strAns As String

        connection.Open()
        With cmdGetSales
            .Connection = connection
            .CommandText = "sp_GetPurchaseDate"
            .CommandType = CommandType.StoredProcedure

            .Parameters.Add(New SqlParameter("@MinMax", SqlDbType.NVarChar, 10))
            .Parameters("@MinMax").Value = strMinMax

            Try
                strAns = .ExecuteScalar
            Catch ex As System.Exception
                'do nothing here, or you may retrieve the error message here
            End Try

        End With

        ' Reached after both a successful call and a swallowed error, since only the execute step
        ' sits inside the Try.
        connection.Close()

        Return strAns
    End Function
End Class
