' Builds the data sets behind a family of accounts-receivable reports by querying customer,
' delivery and receipt tables in SQL Server. Callers first set the filter properties (ID, date,
' customer-name, credit-line and balance ranges, month and year), which are stored in private
' fields and in some cases defaulted or reshaped on the way in, and then call one Create method.
' CreateDataSet runs one parameterised SELECT chosen by report name, and AddSelectCommand_parm
' binds the shared filter values to it. CreateDsAR230 and CreateDsAR250 stream reader rows into
' per-customer totals in typed data sets, and CreateDsAR280 adds opening balances to
' CreateDataSet's AR280 result. Filter fields persist between calls on one instance, so a value
' set for one report carries into the next.
Imports System.Data.SqlClient
Imports System.Text
Imports SBPDAL

Public Class ARReport
    Inherits DataObject

#Region " Storage "
	''' <summary>
	''' One connection shared by CreateDsAR230 and CreateDsAR250; its connection string is assigned
	''' inside those methods just before it is opened.
	''' </summary>
	Dim cnKS As New SqlConnection
	''' <summary>
	''' cmdSQL1 and cmdSQL2 serve the two reader passes of CreateDsAR230 and cmdSQL serves
	''' CreateDsAR250. Each method rebuilds their text and parameters, so no state is relied on
	''' between calls.
	''' </summary>
	Dim cmdSQL1, cmdSQL2, cmdSQL As New SqlCommand
	''' <summary>
	''' Used only by the date setters, which fall back on its stored-procedure lookup when the value
	''' given is not a date.
	''' </summary>
	Dim objGetData As New GetData
	''' <summary>
	''' Reused by CreateDataSet and CreateDsAR290, each of which replaces it with a new adapter per
	''' call.
	''' </summary>
	Dim sdaAR As SqlDataAdapter

	''' <summary>
	''' ID range bounds for the report queries. The upper bound is extended by character 255 both by
	''' default and in the EndID setter, so an ID that starts with the entered text but is longer
	''' can still satisfy the "&lt;=" test when that character sorts after the others.
	''' </summary>
	Dim mstrBegID As String = ""
	Dim mstrEndID As String = Chr(255)
    ''' <summary>
    ''' Wide default date bounds, so a report run without date properties set still gets parseable
    ''' dates that admit every row.
    ''' </summary>
    Dim mstrBegDate As String = "1911/1/1"
    Dim mstrEndDate As String = "9999/12/31"
	Dim mStrCustomerName As String = ""
	''' <summary>
	''' When True, AR220 and AR221 keep only deliveries whose receivable minus received amount is
	''' non-zero.
	''' </summary>
	Dim mblnUnReceive As Boolean = False

	''' <summary>
	''' Default to the current year and month at construction; CreateDsAR250 uses them to pick its
	''' month-end cut-off and aging buckets.
	''' </summary>
	Dim MyYear As String = CStr(Now.Year)
    Dim MyMonth As String = CStr(Now.Month)

    ''' <summary>
    ''' Kept as strings; CreateDsAR290 adds each matching filter only when IsNumeric accepts the
    ''' text, so an unset (Nothing) or non-numeric value leaves that filter off.
    ''' </summary>
    Dim mdBegCreditLine, mdEndCreditLine, mdBegBalance, mdEndBalance, mdAboveAMT As String
    ''' <summary>
    ''' Defaults to True, which makes CreateDsAR290 keep only customers with a negative
    ''' CreditBalance until the caller sets ZeroPrint to False.
    ''' </summary>
    Dim bZeroPrint As Boolean = True
	''' <summary>
	''' Optional customer-ID range for AR220 and AR221; empty means the bound is left out of the SQL
	''' and no parameter is bound.
	''' </summary>
	Dim mstrBegCustomerID As String = ""
	Dim mstrEndCustomerID As String = ""
#End Region

#Region "  Properties "
	Public Property BegDate() As String
		Get
			Return mstrBegDate
		End Get
		Set(ByVal Value As String)
			' IIf is an ordinary function that evaluates both branches, so the stored-procedure
			' lookup runs on every set, even when Value is already a date. A non-date value is
			' replaced by the earliest receive date that lookup returns.
			mstrBegDate = IIf(IsDate(Value) = True, Value, objGetData.RunGetDate_SP("Min", "sp_GetReceiveDate"))
			' Falls back to a fixed early date when the lookup also yields no valid date, so CDate
			' on this field later in CreateDsAR230 does not fail.
			If Not IsDate(mstrBegDate) Then
			    mstrBegDate = "1911/01/01"
            End If
			mstrBegDate = Format(mstrBegDate, "Short Date")
		End Set
	End Property

	Public Property EndDate() As String
		Get
			Return mstrEndDate
		End Get
		Set(ByVal Value As String)
			' Mirrors BegDate: a non-date value is replaced by the latest receive date from the
			' stored procedure, and then by a fixed late date if that is not a date either.
			mstrEndDate = IIf(IsDate(Value) = True, Value, objGetData.RunGetDate_SP("Max", "sp_GetReceiveDate"))
			If Not IsDate(mstrEndDate) Then
			    mstrEndDate = "9999/12/31"
            End If
			mstrEndDate = Format(mstrEndDate, "Short Date")
		End Set
	End Property

	Public WriteOnly Property BegID() As String
		Set(ByVal Value As String)
			mstrBegID = Value
		End Set
	End Property

	Public WriteOnly Property EndID() As String
		Set(ByVal Value As String)
			' The stored bound gets character 255 appended here, whereas the customer-ID upper
			' bound gets it later, in AddSelectCommand_parm.
			mstrEndID = Value & Chr(255)
		End Set
	End Property

	Public WriteOnly Property CustomerName() As String
		Set(ByVal Value As String)
			mStrCustomerName = Value
		End Set
	End Property

	''' <summary>
	''' Shares mstrBegDate with BegDate; whichever of the two is set last wins. Only the fallback
	''' differs, which here comes from the delivery-date stored procedure.
	''' </summary>
	Public Property BegDeliveryDate() As String
		Get
			BegDeliveryDate = mstrBegDate
		End Get
		Set(ByVal Value As String)
			mstrBegDate = IIf(IsDate(Value) = True, Value, objGetData.RunGetDate_SP("Min", "sp_GetDeliveryDate"))
			If Not IsDate(mstrBegDate) Then
			    mstrBegDate = "1911/01/01"
            End If
			mstrBegDate = Format(mstrBegDate, "Short Date")
		End Set
	End Property

	''' <summary>
	''' Shares mstrEndDate with EndDate, taking its fallback from the latest delivery date instead
	''' of the latest receive date.
	''' </summary>
	Public Property EndDeliveryDate() As String
		Get
			EndDeliveryDate = mstrEndDate
		End Get
		Set(ByVal Value As String)
			mstrEndDate = IIf(IsDate(Value) = True, Value, objGetData.RunGetDate_SP("Max", "sp_GetDeliveryDate"))
			If Not IsDate(mstrEndDate) Then
			    mstrEndDate = "9999/12/31"
            End If
			mstrEndDate = Format(mstrEndDate, "Short Date")
		End Set
	End Property

	Public WriteOnly Property UnReceive() As Boolean
		Set(ByVal Value As Boolean)
			mblnUnReceive = Value
		End Set
	End Property


	''' <summary>
	''' Read with Val in CreateDsAR250, so text that is not a valid month number (1 to 12) makes the
	''' DaysInMonth call there throw.
	''' </summary>
	Public WriteOnly Property Month() As String
		Set(ByVal Value As String)
			MyMonth = Value
		End Set
	End Property

	Public WriteOnly Property Year() As String
		Set(ByVal Value As String)
			MyYear = Value
		End Set
	End Property

    Public WriteOnly Property BegCreditLine() As String
        Set(ByVal Value As String)
            mdBegCreditLine = Value
        End Set

    End Property
    Public WriteOnly Property EndCreditLine() As String
        Set(ByVal Value As String)
            mdEndCreditLine = Value
        End Set

    End Property
    Public WriteOnly Property BegBalance() As String
        Set(ByVal Value As String)
            mdBegBalance = Value
        End Set

    End Property
    Public WriteOnly Property EndBalance() As String
        Set(ByVal Value As String)
            mdEndBalance = Value
        End Set

    End Property

    Public WriteOnly Property AboveAMT() As String
        Set(ByVal Value As String)
            mdAboveAMT = Value
        End Set

    End Property

    Public WriteOnly Property ZeroPrint() As Boolean
        Set(ByVal Value As Boolean)
            bZeroPrint = Value
        End Set

    End Property
	Public WriteOnly Property BegCustomerID() As String
		Set(ByVal Value As String)
			mstrBegCustomerID = Value
		End Set
	End Property

	Public WriteOnly Property EndCustomerID() As String
		Set(ByVal Value As String)
			mstrEndCustomerID = Value
		End Set
	End Property
#End Region

#Region " CreateDataSet "
    ''' <summary>
    ''' Picks the SQL by report name, appends only the optional filters whose fields are set, binds
    ''' the parameters and fills one table. An unrecognised name leaves the command text empty, so
    ''' Fill throws and the exception propagates to the caller.
    ''' </summary>
    Public Function CreateDataSet(ByVal strReportName As String) As DataSet
        Dim ds As New DataSet
        Dim strTableName As String = ""
        Dim strSQL As New StringBuilder
        Try
            ' The builder is new, so this clear has nothing to remove; the same reset pattern
            ' appears in every Create method.
            strSQL.Remove(0, strSQL.Length)
            Select Case strReportName
                Case "AR210"
                    strTableName = "AR210"
                    strSQL.Append("SELECT AccountReceivableMaster.ReceiveID, AccountReceivableMaster.ReceiveDate, AccountReceivableMaster.CustomerID, AccountReceivableMaster.ReceiveCash, AccountReceivableMaster.ReceiveCheck, AccountReceivableMaster.NoteNo, AccountReceivableMaster.DueDate, AccountReceivableMaster.BankID, AccountReceivableMaster.AccountNo, AccountReceivableMaster.Discount, AccountReceivableMaster.Remittance, AccountReceivableMaster.Advance, AccountReceivableMaster.Others, AccountReceivableMaster.ReceiveAmount, AccountReceivableMaster.TotalBalance, AccountReceivableMaster.VoucID, AccountReceivableMaster.ReceiveType, Customer.CustomerAttribName FROM AccountReceivableMaster INNER JOIN Customer ON AccountReceivableMaster.CustomerID = Customer.CustomerID ")
                    ' ID bounds are always applied for this report; with the defaults, the range
                    ' runs from the empty string up to character 255.
                    strSQL.Append("WHERE ReceiveID>=@BegID And ReceiveID <=@EndID ")

                    ' With the default or setter-filled dates these fields are never empty, so the
                    ' date range is normally always applied.
                    If mstrBegDate <> "" Then
                        strSQL.Append("And ReceiveDate>=@BegDate ")
                    End If

                    If mstrEndDate <> "" Then
                        strSQL.Append("And ReceiveDate<=@EndDate ")
                    End If

                    ' The bound value is wrapped in % on both sides, so this is a substring match
                    ' on the customer attribute name.
                    If mStrCustomerName <> "" Then
                        strSQL.Append("And CustomerAttribName LIKE  @CustomerAttribName ")
                    End If
                Case "AR220"
                    ' This report's table is named DeliveryMaster, not AR220, so callers must look
                    ' it up under that name.
                    strTableName = "DeliveryMaster"
                    strSQL.Append("SELECT DeliveryMaster.DeliveryID, DeliveryMaster.DeliveryDate, DeliveryMaster.CustomerID, DeliveryMaster.SalesManID, DeliveryMaster.DeliveryProperty, DeliveryMaster.DeliveryAddress, DeliveryMaster.InvoiceNo, DeliveryMaster.InvoiceDate, DeliveryMaster.CustomerOrderNo, DeliveryMaster.SubTotal, DeliveryMaster.ValueAddTax, DeliveryMaster.Amount, DeliveryMaster.LimitDate, DeliveryMaster.VoucID, DeliveryMaster.TaxType, DeliveryMaster.UserNo, DeliveryMaster.ModUser, DeliveryMaster.Notes, Customer.InvoiceNo AS UnifyNo, DeliveryMaster.AccountReceivable - DeliveryMaster.Received AS UnReceive, Customer.CustomerName, Customer.ContactMan1, Customer.ContactPhone1, Customer.CustomerAddress, DeliveryMaster.AccountReceivable, DeliveryMaster.Received , CustomerAttribName ")
                    strSQL.Append("FROM DeliveryMaster LEFT OUTER JOIN Customer ON Customer.CustomerID = DeliveryMaster.CustomerID ")
                    strSQL.Append("WHERE DeliveryID>=@BegID And DeliveryID<=@EndID ")

                    If mstrBegDate <> "" Then
                        strSQL.Append("And DeliveryDate>=@BegDate ")
                    End If

                    If mstrEndDate <> "" Then
                        strSQL.Append("And DeliveryDate<=@EndDate ")
                    End If

                    If mStrCustomerName <> "" Then
                        strSQL.Append("And CustomerAttribName LIKE @CustomerAttribName ")
                    End If

                    ' Keeps only deliveries with an outstanding amount, the same expression
                    ' returned in the UnReceive column.
                    If mblnUnReceive Then
                        strSQL.Append("And (DeliveryMaster.AccountReceivable - DeliveryMaster.Received) <>0 ")
                    End If

                    ' The customer-ID bounds are appended only when set, and AddSelectCommand_parm
                    ' adds their parameters under the same conditions, so the SQL and the
                    ' parameter list stay in step.
                    If mstrBegCustomerID <> "" Then
                        strSQL.Append("And DeliveryMaster.CustomerID >=@BegCustomerID ")
                    End If

                    If mstrEndCustomerID <> "" Then
                        strSQL.Append("And DeliveryMaster.CustomerID <=@EndCustomerID ")
                    End If
                Case "AR221"
                    strTableName = "AR221"
                    strSQL.Append("SELECT DeliveryMaster.DeliveryID, DeliveryMaster.DeliveryDate, DeliveryMaster.CustomerID, DeliveryMaster.SalesManID, DeliveryMaster.DeliveryProperty, DeliveryMaster.DeliveryAddress, DeliveryMaster.InvoiceNo, DeliveryMaster.InvoiceDate, DeliveryMaster.CustomerOrderNo, DeliveryMaster.SubTotal, DeliveryMaster.ValueAddTax, DeliveryMaster.Amount, DeliveryMaster.AccountReceivable, DeliveryMaster.Received, DeliveryMaster.TaxType, DeliveryMaster.InvType, DeliveryDetail.SEQ, DeliveryDetail.ProductID, DeliveryDetail.SalesQuantity, DeliveryDetail.SalesUnitPrice, DeliveryDetail.SalesAmount, DeliveryDetail.DiscountRate, Product.ProductName, Customer.CustomerAttribName, Customer.CustomerName, Customer.ContactMan1, Customer.ContactMan2, Customer.ContactPhone1, Customer.ContactPhone2, Customer.Fax, Customer.CustomerAddress, Customer.InvoiceAddress, Customer.InvoiceNo AS UnifyNo,DeliveryDetail.Notes ")
                    ' The parenthesised nested join attaches detail lines (with their product) to
                    ' each delivery as one outer-joined unit, so a delivery with no detail lines
                    ' still appears, with null detail columns. One row comes back per detail line.
                    strSQL.Append("FROM Customer INNER JOIN DeliveryMaster ON Customer.CustomerID = DeliveryMaster.CustomerID LEFT OUTER JOIN Product INNER JOIN DeliveryDetail ON Product.ProductID = DeliveryDetail.ProductID ON DeliveryMaster.DeliveryID = DeliveryDetail.DeliveryID ")
                    strSQL.Append("WHERE DeliveryMaster.DeliveryID>=@BegID And DeliveryMaster.DeliveryID<=@EndID ")
                    If mstrBegDate <> "" Then
                        strSQL.Append("And DeliveryMaster.DeliveryDate>=@BegDate ")
                    End If
                    If mstrEndDate <> "" Then
                        strSQL.Append("And DeliveryMaster.DeliveryDate<=@EndDate ")
                    End If
                    If mStrCustomerName <> "" Then
                        strSQL.Append("And CustomerAttribName LIKE @CustomerAttribName ")
                    End If
                    If mblnUnReceive Then
                        strSQL.Append("And (DeliveryMaster.AccountReceivable - DeliveryMaster.Received) <>0 ")
                    End If
                    If mstrBegCustomerID <> "" Then
                        strSQL.Append("And DeliveryMaster.CustomerID >=@BegCustomerID ")
                    End If
                    If mstrEndCustomerID <> "" Then
                        strSQL.Append("And DeliveryMaster.CustomerID <=@EndCustomerID ")
                    End If
                Case "AR240"
                    strTableName = "AR240"
                    strSQL.Append("SELECT CustomerID, CustomerAttribName, Advance FROM Customer ")
                    ' Only customers with a non-zero advance are returned, and the ID bounds apply
                    ' to CustomerID here rather than to a document ID.
                    strSQL.Append("WHERE (Advance <> 0) AND CustomerID>=@BegID And CustomerID<=@EndID ")

                    If mStrCustomerName <> "" Then
                        strSQL.Append("And CustomerAttribName LIKE @CustomerAttribName ")
                    End If

                Case "AR280"
                    strTableName = "AR280"
                    ' Only this branch names the data set; CreateDsAR280 relies on the table being
                    ' called AR280.
                    ds.DataSetName = strTableName
                    ' ARBegging starts at 0 on every delivery row; CreateDsAR280 later fills it in
                    ' for one row per customer.
                    strSQL.Append("SELECT 0 AS ARBegging, Customer.CustomerAttribName, DeliveryMaster.DeliveryID, DeliveryMaster.DeliveryDate, DeliveryMaster.CustomerID, DeliveryMaster.DeliveryProperty, DeliveryMaster.SalesManID, DeliveryMaster.InvoiceNo, DeliveryMaster.InvoiceDate, DeliveryMaster.SubTotal, DeliveryMaster.ValueAddTax, DeliveryMaster.Amount, DeliveryMaster.AccountReceivable, DeliveryMaster.Received, DeliveryMaster.LimitDate, DeliveryMaster.UserNo, DeliveryMaster.ModUser, DeliveryMaster.TaxType, DeliveryMaster.Notes, DeliveryMaster.VoucID, Customer.CustomerID AS Expr1 ")
                    strSQL.Append("FROM DeliveryMaster LEFT JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID ")
                    ' Unlike the other branches, the date bounds are always in the SQL here and
                    ' the ID bounds are not, although AddSelectCommand_parm still binds all five
                    ' base parameters.
                    strSQL.Append("WHERE DeliveryMaster.DeliveryDate>=@BegDate And DeliveryMaster.DeliveryDate<=@EndDate ")

                    If mStrCustomerName <> "" Then
                        strSQL.Append("AND CustomerAttribName LIKE @CustomerAttribName ")
                    End If
                    ' Ordering by customer lets the report group deliveries per customer.
                    strSQL.Append("ORDER BY DeliveryMaster.CustomerID ")

            End Select
            ' The adapter opens and closes its own connection during Fill, so no connection is
            ' held after this method returns.
            sdaAR = New SqlDataAdapter(strSQL.ToString, ConnectionString)
            ' Binds the shared filter values; it adds a parameter for every placeholder any branch
            ' can append, so each optional clause finds its value.
            AddSelectCommand_parm(sdaAR.SelectCommand)
            sdaAR.Fill(ds, strTableName)
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
#End Region

#Region " CreateDsAR230 "
    ''' <summary>
    ''' Builds a per-customer receivable summary up to the end date in two reader passes, first
    ''' deliveries and then receipts. Each amount is split at the begin date into an opening part
    ''' and an in-period part, and each balance is derived at the end. The ID range is not applied
    ''' here; only the customer-name filter narrows the rows.
    ''' </summary>
    Public Function CreateDsAR230() As DataSet
        Dim dsAR230 As New dsAR230
        Dim drAR As DataRow
        Dim dtAR As DataTable
        Dim dvAR As DataView
        Dim drARReport As SqlClient.SqlDataReader
        Dim intPosition As Integer

        Dim dBeginArDate As Date
        Dim dEndDate As Date

        Dim strSQL As New System.Text.StringBuilder
        strSQL.Remove(0, strSQL.Length)
        ' Fetches every delivery up to the end date; the split into before and within the period
        ' happens in code, so a single query serves both columns.
        strSQL.Append("SELECT DeliveryMaster.DeliveryDate, DeliveryMaster.CustomerID, Customer.CustomerAttribName, DeliveryMaster.AccountReceivable FROM DeliveryMaster INNER JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID WHERE (DeliveryMaster.DeliveryDate <= @sDate) ")
        If mStrCustomerName <> "" Then
            strSQL.Append("And Customer.CustomerAttribName LIKE @CustomerAttribName ")
        End If

        cmdSQL1.CommandText = strSQL.ToString
        cmdSQL1.Connection = cnKS
        cmdSQL1.Parameters.Clear()
        cmdSQL1.Parameters.Add(New SqlParameter("@sDate", SqlDbType.DateTime, 8, "DeliveryDate"))
        ' The name parameter is bound even when the LIKE clause was not appended, and the unused
        ' value is then simply carried along with the command.
        cmdSQL1.Parameters.Add(New SqlParameter("@CustomerAttribName", SqlDbType.NVarChar, 12, "CustomerAttribName"))

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("SELECT AccountReceivableMaster.ReceiveDate, AccountReceivableMaster.CustomerID, Customer.CustomerAttribName, AccountReceivableMaster.TotalBalance FROM AccountReceivableMaster INNER JOIN Customer ON AccountReceivableMaster.CustomerID = Customer.CustomerID WHERE (AccountReceivableMaster.ReceiveDate <= @sDate) ")
        If mStrCustomerName <> "" Then
            strSQL.Append("And Customer.CustomerAttribName LIKE @CustomerAttribName ")
        End If

        cmdSQL2.CommandText = strSQL.ToString
        cmdSQL2.Connection = cnKS
        cmdSQL2.Parameters.Clear()
        cmdSQL2.Parameters.Add(New SqlParameter("@sDate", SqlDbType.DateTime, 8, "ReceiveDate"))
        cmdSQL2.Parameters.Add(New SqlParameter("@CustomerAttribName", SqlDbType.NVarChar, 12, "CustomerAttribName"))

        ' Must be set before the first Open below; both commands share this connection.
        cnKS.ConnectionString = ConnectionString

        dtAR = New DataTable
        ' Replaces the empty table just created with the typed data set's AR230 table, so rows are
        ' added to the table that is returned.
        dtAR = dsAR230.Tables("AR230")
        dvAR = dtAR.DefaultView
        ' Sorting on CustomerID is what lets DataView.Find look rows up by customer ID; Find
        ' returns -1 when no row matches.
        dvAR.Sort = "CustomerID"

        ' CDate needs both fields to hold parseable dates, which the defaults and the setters'
        ' fallbacks provide.
        dBeginArDate = CDate(mstrBegDate)
        dEndDate = CDate(mstrEndDate)
        cmdSQL1.Parameters("@sDate").Value = dEndDate
        cmdSQL1.Parameters("@CustomerAttribName").Value = "%" & mStrCustomerName & "%"
        cnKS.Open()
        ' CloseConnection makes drARReport.Close also close cnKS, which is what allows the second
        ' cnKS.Open further down to succeed.
        drARReport = cmdSQL1.ExecuteReader(CommandBehavior.CloseConnection)
        While drARReport.Read
            ' Creates a zeroed row the first time a customer appears, so the additions below never
            ' meet a null column.
            intPosition = dvAR.Find(drARReport.GetString(1))
            If intPosition = -1 Then
                drAR = dtAR.NewRow
                drAR.Item("CustomerID") = drARReport.GetString(1)
                drAR.Item("CustomerAttribName") = drARReport(2)
                drAR.Item("ARBeginning") = 0
                drAR.Item("ARPeriod") = 0
                drAR.Item("ARReceive") = 0
                drAR.Item("ARBalance") = 0
                dtAR.Rows.Add(drAR)
            End If
            ' Looks the customer up again because adding the row changes the view, and the new
            ' row's position is only known after it has been re-sorted into place.
            intPosition = dvAR.Find(drARReport.GetString(1))
            If intPosition <> -1 Then
                dvAR(intPosition).BeginEdit()
                ' Deliveries dated before the begin date count toward the opening balance, and
                ' those from the begin date up to the end date count as period sales.
                If drARReport.GetDateTime(0) < dBeginArDate Then
                    dvAR(intPosition).Item("ARBeginning") = CDec(dvAR(intPosition).Item("ARBeginning")) + drARReport.GetDecimal(3)
                Else
                    dvAR(intPosition).Item("ARPeriod") = CDec(dvAR(intPosition).Item("ARPeriod")) + drARReport.GetDecimal(3)
                End If
                dvAR(intPosition).EndEdit()
            End If
        End While
        drARReport.Close()

        cmdSQL2.Parameters("@sDate").Value = dEndDate
        cmdSQL2.Parameters("@CustomerAttribName").Value = "%" & mStrCustomerName & "%"
        cnKS.Open()
        ' The receipts pass repeats the same find-or-add pattern, so a customer with receipts but
        ' no deliveries still gets a row.
        drARReport = cmdSQL2.ExecuteReader(CommandBehavior.CloseConnection)
        While drARReport.Read
            intPosition = dvAR.Find(drARReport.GetString(1))
            If intPosition = -1 Then
                drAR = dtAR.NewRow
                drAR.Item("CustomerID") = drARReport.GetString(1)
                drAR.Item("CustomerAttribName") = drARReport(2)
                drAR.Item("ARBeginning") = 0
                drAR.Item("ARPeriod") = 0
                drAR.Item("ARReceive") = 0
                drAR.Item("ARBalance") = 0
                dtAR.Rows.Add(drAR)
            End If
            intPosition = dvAR.Find(drARReport.GetString(1))
            If intPosition <> -1 Then
                dvAR(intPosition).BeginEdit()
                ' Receipts before the begin date reduce the opening balance, and later ones go
                ' into ARReceive. For example, deliveries of 100 before and 50 within the period
                ' with receipts of 30 before and 20 within give ARBeginning 70, ARPeriod 50 and
                ' ARReceive 20.
                If drARReport.GetDateTime(0) < dBeginArDate Then
                    dvAR(intPosition).Item("ARBeginning") = CDec(dvAR(intPosition).Item("ARBeginning")) - drARReport.GetDecimal(3)
                Else
                    dvAR(intPosition).Item("ARReceive") = CDec(dvAR(intPosition).Item("ARReceive")) + drARReport.GetDecimal(3)
                End If
                dvAR(intPosition).EndEdit()
            End If
        End While
        drARReport.Close()

        For Each drAR In dtAR.Rows
            drAR.BeginEdit()
            ' Continuing that example, ARBalance is 70 + 50 - 20 = 100, the amount still
            ' receivable at the end date.
            drAR.Item("ARBalance") = CDec(drAR.Item("ARBeginning")) + CDec(drAR.Item("ARPeriod")) - CDec(drAR.Item("ARReceive"))
            drAR.EndEdit()
        Next
        Return dsAR230
    End Function
#End Region

#Region " CreateDsAR250 "
    ''' <summary>
    ''' Ages each customer's outstanding delivery amounts into calendar-month buckets relative to
    ''' the month given by Year and Month, then totals them. Only deliveries whose receivable
    ''' differs from the received amount, up to the last day of that month, are read.
    ''' </summary>
    Public Function CreateDsAR250() As DataSet
        Dim dsAR250 As New dsAR250
        Dim dt0030, dt3160, dt6190, dt9120 As Date
        Dim drAR As DataRow
        Dim dtAR As DataTable
        Dim dvAR As DataView
        Dim drARReport As SqlClient.SqlDataReader
        Dim intPosition As Integer
        Dim ldEndDate As Date
        Dim strSQL As New System.Text.StringBuilder
        strSQL.Remove(0, strSQL.Length)
        ' The AR column is computed in SQL as receivable minus received, so only the still-open
        ' part of each delivery is aged.
        strSQL.Append("SELECT DeliveryMaster.DeliveryDate, DeliveryMaster.CustomerID, Customer.CustomerAttribName, DeliveryMaster.AccountReceivable - DeliveryMaster.Received AS AR FROM DeliveryMaster INNER JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID WHERE (DeliveryMaster.DeliveryDate <= @sDate) AND (DeliveryMaster.AccountReceivable <> DeliveryMaster.Received) ")

        ' Here the ID bounds filter on CustomerID, not on a delivery ID.
        strSQL.Append("And Customer.CustomerID>=@BegID And Customer.CustomerID<=@EndID ")

        If mStrCustomerName <> "" Then
            strSQL.Append("And Customer.CustomerAttribName LIKE @CustomerAttribName ")
        End If

        cmdSQL.CommandText = strSQL.ToString
        cmdSQL.Connection = cnKS
        cmdSQL.Parameters.Clear()
        cmdSQL.Parameters.Add(New SqlParameter("@sDate", SqlDbType.DateTime, 8, "DeliveryDate"))
        cmdSQL.Parameters.Add(New SqlParameter("@BegID", SqlDbType.VarChar, 10, "CustomerID"))
        cmdSQL.Parameters.Add(New SqlParameter("@EndID", SqlDbType.VarChar, 10, "CustomerID"))
        cmdSQL.Parameters.Add(New SqlParameter("@CustomerAttribName", SqlDbType.NVarChar, 12, "CustomerAttribName"))
        cnKS.ConnectionString = ConnectionString

        dtAR = New DataTable
        dtAR = dsAR250.Tables("AR250")
        dvAR = dtAR.DefaultView
        dvAR.Sort = "CustomerID"

        ' DaysInMonth gives the last day of the chosen month, including 29 for February of a leap
        ' year.
        Dim eDay As String = Str(Date.DaysInMonth(Val(MyYear), Val(MyMonth)))

        ' The cut-off is midnight at the start of the last day, so DeliveryDate values later that
        ' same day fall outside the "<=" test.
        ldEndDate = Convert.ToDateTime(MyYear & "/" & MyMonth & "/" & eDay)

        ' Overwrites the shared end-date field, so a later report run on the same instance uses
        ' this month-end unless EndDate is set again.
        mstrEndDate = ldEndDate.ToString
        ' Bucket starts step back one calendar month each. For month 3, dt0030 is the 1st of month
        ' 3, dt3160 the 1st of month 2, dt6190 the 1st of month 1 and dt9120 the 1st of month 12
        ' of the previous year.
        dt0030 = Convert.ToDateTime(MyYear & "/" & MyMonth & "/01")
        dt3160 = dt0030.AddMonths(-1)
        dt6190 = dt3160.AddMonths(-1)
        dt9120 = dt6190.AddMonths(-1)

        cmdSQL.Parameters("@sDate").Value = ldEndDate
        cmdSQL.Parameters("@BegID").Value = mstrBegID
        cmdSQL.Parameters("@EndID").Value = mstrEndID
        cmdSQL.Parameters("@CustomerAttribName").Value = "%" & mStrCustomerName & "%"

        cnKS.Open()
        drARReport = cmdSQL.ExecuteReader(CommandBehavior.CloseConnection)
        While drARReport.Read
            intPosition = dvAR.Find(drARReport.GetString(1))
            If intPosition = -1 Then
                drAR = dtAR.NewRow
                drAR.Item("CustomerID") = drARReport.GetString(1)
                drAR.Item("CustomerAttribName") = drARReport(2)
                drAR.Item("AR0030") = 0
                drAR.Item("AR3160") = 0
                drAR.Item("AR6190") = 0
                drAR.Item("AR9120") = 0
                drAR.Item("AR1200") = 0
                drAR.Item("ARBalance") = 0
                dtAR.Rows.Add(drAR)
            End If
            intPosition = dvAR.Find(drARReport.GetString(1))
            If intPosition <> -1 Then
                dvAR(intPosition).BeginEdit()
                ' The five tests cover every date exactly once, because each lower bound is the
                ' previous bucket's exclusive upper bound, so each delivery lands in one bucket.
                If drARReport.GetDateTime(0) >= dt0030 Then
                    dvAR(intPosition).Item("AR0030") = CDec(dvAR(intPosition).Item("AR0030")) + drARReport.GetDecimal(3)
                End If
                If drARReport.GetDateTime(0) >= dt3160 And drARReport.GetDateTime(0) < dt0030 Then
                    dvAR(intPosition).Item("AR3160") = CDec(dvAR(intPosition).Item("AR3160")) + drARReport.GetDecimal(3)
                End If
                If drARReport.GetDateTime(0) >= dt6190 And drARReport.GetDateTime(0) < dt3160 Then
                    dvAR(intPosition).Item("AR6190") = CDec(dvAR(intPosition).Item("AR6190")) + drARReport.GetDecimal(3)
                End If
                If drARReport.GetDateTime(0) >= dt9120 And drARReport.GetDateTime(0) < dt6190 Then
                    dvAR(intPosition).Item("AR9120") = CDec(dvAR(intPosition).Item("AR9120")) + drARReport.GetDecimal(3)
                End If
                ' Anything dated before dt9120 falls into the oldest bucket, AR1200, with no lower
                ' limit.
                If drARReport.GetDateTime(0) < dt9120 Then
                    dvAR(intPosition).Item("AR1200") = CDec(dvAR(intPosition).Item("AR1200")) + drARReport.GetDecimal(3)
                End If
                dvAR(intPosition).EndEdit()
            End If
        End While
        drARReport.Close()
        For Each drAR In dtAR.Rows
            drAR.BeginEdit()
            ' The balance is the sum of the five buckets, which equals the total outstanding
            ' amount read for the customer.
            drAR.Item("ARBalance") = CDec(drAR.Item("AR0030")) + CDec(drAR.Item("AR3160")) + CDec(drAR.Item("AR6190")) + CDec(drAR.Item("AR9120")) + CDec(drAR.Item("AR1200"))
            drAR.EndEdit()
        Next
        Return dsAR250
    End Function
#End Region

#Region " CreateDsAR280 "
    ''' <summary>
    ''' Takes CreateDataSet's AR280 delivery rows for the period and adds each customer's opening
    ''' balance: the outstanding amount on deliveries dated before the begin date. A customer with
    ''' no deliveries in the period gets a new placeholder row that carries only that balance.
    ''' </summary>
    Public Function CreateDsAR280() As DataSet
        Dim ds As New DataSet
        Dim intPosition As Integer
        Dim cmd As SqlCommand
        Dim cn As SqlConnection
        Dim dr As DataRow
        Dim dt As DataTable
        Dim dv As DataView
        Dim strSQL As New System.Text.StringBuilder

        Try
            ' The returned data set replaces the empty one created above, and its AR280 table is
            ' the one extended below.
            ds = CreateDataSet("AR280")
            dt = ds.Tables("AR280")
            dv = dt.DefaultView
            dv.Sort = "CustomerID"

            cn = New SqlConnection(ConnectionString)
            cn.Open()

            strSQL.Remove(0, strSQL.Length)
            ' Grouping by customer yields one summed outstanding amount per customer.
            strSQL.Append("SELECT DISTINCT DeliveryMaster.CustomerID, CustomerAttribName,")
            strSQL.Append("Sum (AccountReceivable - Received) AS ARBegging ")
            strSQL.Append("FROM DeliveryMaster LEFT JOIN Customer ON DeliveryMaster.CustomerID = Customer.CustomerID ")
            strSQL.Append("WHERE (AccountReceivable - Received) <> 0 ")
            ' Strictly before the begin date, so deliveries on the begin date belong to the period
            ' rows rather than the opening balance.
            strSQL.Append("And DeliveryMaster.DeliveryDate<@BegDate ")

            If mStrCustomerName <> "" Then
                strSQL.Append("And CustomerAttribName LIKE @CustomerAttribName ")
            End If

            strSQL.Append("GROUP  BY DeliveryMaster.CustomerID,CustomerAttribName")

            cmd = New SqlCommand(strSQL.ToString, cn)
            cmd.Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
            cmd.Parameters.Add("@CustomerAttribName", SqlDbType.NVarChar, 12)
            ' The date is passed as its stored string, and SqlClient converts it to DateTime when
            ' the command executes.
            cmd.Parameters("@BegDate").Value = mstrBegDate
            cmd.Parameters("@CustomerAttribName").Value = "%" & mStrCustomerName & "%"

            Dim drReader As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            While drReader.Read
                ' With the LEFT JOIN, CustomerID comes from DeliveryMaster, and groups with a null
                ' customer ID are skipped because Find and GetString need a value.
                If Not IsDBNull(drReader(0)) Then
                    intPosition = dv.Find(drReader.GetString(0))
                    If intPosition = -1 Then
                        dr = dt.NewRow
                        dr("CustomerID") = drReader.GetString(0)
                        dr("CustomerAttribName") = drReader(1)
                        ' Placeholder rows get DeliveryProperty "1" and zero amounts, so only
                        ' their opening balance affects totals.
                        dr("DeliveryProperty") = "1"
                        dr("ARBegging") = drReader.GetDecimal(2)
                        dr("SubTotal") = 0
                        dr("Amount") = 0
                        dr("ValueAddTax") = 0
                        dr("AccountReceivable") = 0
                        dr("Received") = 0
                        dt.Rows.Add(dr)
                    Else
                        ' For a customer already in the period rows, the balance is written onto
                        ' the single row Find returns, so it is counted once per customer rather
                        ' than on every delivery.
                        dr = dv(intPosition).Row
                        dr.BeginEdit()
                        dr("ARBegging") = drReader.GetDecimal(2)
                        dr.EndEdit()
                    End If
                End If
            End While
            drReader.Close()
        Catch ex As Exception
            Throw
        End Try

        Return ds
    End Function
#End Region

#Region " CreateDsAR290 "
    ''' <summary>
    ''' Lists customers from the Customer table within the ID range, adding each optional
    ''' credit-line, balance and amount filter only when its value is numeric, and adds the computed
    ''' AboveAMT column.
    ''' </summary>
    Public Function CreateDsAR290() As DataSet
        Dim ds As New DataSet
        Dim strSQL As New System.Text.StringBuilder
        Try
            ds.DataSetName = "AR290"

            strSQL.Remove(0, strSQL.Length)
            ' AboveAMT is the magnitude of a negative credit balance and 0 otherwise. For example,
            ' CreditBalance -500 gives 500, and 200 gives 0.
            strSQL.Append("SELECT *,'AboveAMT' = CASE WHEN CreditBalance>0 Then 0 Else -CreditBalance END ")
            strSQL.Append("FROM Customer ")
            strSQL.Append("WHERE CustomerID >=@BegID And CustomerID <= @EndID ")
            If mStrCustomerName <> "" Then
                strSQL.Append("AND CustomerAttribName LIKE @CustomerAttribName ")
            End If

            If IsNumeric(mdBegCreditLine) Then
                strSQL.Append("AND CreditLine >= @BegCreditLine ")
            End If
            If IsNumeric(mdEndCreditLine) Then
                strSQL.Append("AND CreditLine <= @EndCreditLine ")
            End If
            If IsNumeric(mdBegBalance) Then
                strSQL.Append("AND CreditBalance >= @BegBalance ")
            End If
            If IsNumeric(mdEndBalance) Then
                strSQL.Append("AND CreditBalance<= @EndBalance ")
            End If
            ' Repeats the CASE expression because the column alias cannot be referenced in the
            ' WHERE clause.
            If IsNumeric(mdAboveAMT) Then
                strSQL.Append("AND (CASE WHEN CreditBalance>0 Then 0 Else -CreditBalance END)>= @AboveAMT ")
            End If
            ' With the default True, only customers whose CreditBalance is below zero are kept.
            If bZeroPrint = True Then
                strSQL.Append("AND CreditBalance <0 ")
            End If


            strSQL.Append("ORDER BY Customer.CustomerID ")

            ' Each parameter is added under the same IsNumeric test that appended its clause, so
            ' placeholders and parameters always match.
            sdaAR = New SqlDataAdapter(strSQL.ToString, ConnectionString)
            With sdaAR.SelectCommand
                .Parameters.Add("@BegID", SqlDbType.VarChar, 8).Value = mstrBegID
                .Parameters.Add("@EndID", SqlDbType.VarChar, 8).Value = mstrEndID
                If IsNumeric(mdBegCreditLine) Then
                    ' The numeric text is assigned as a string and SqlClient converts it to
                    ' Decimal when the command runs.
                    .Parameters.Add("@BegCreditLine", SqlDbType.Decimal, 9).Value = mdBegCreditLine
                End If
                If IsNumeric(mdEndCreditLine) Then
                    .Parameters.Add("@EndCreditLine", SqlDbType.Decimal, 9).Value = mdEndCreditLine
                End If
                If IsNumeric(mdBegBalance) Then
                    .Parameters.Add("@BegBalance", SqlDbType.Decimal, 9).Value = mdBegBalance
                End If
                If IsNumeric(mdEndBalance) Then
                    .Parameters.Add("@EndBalance", SqlDbType.Decimal, 9).Value = mdEndBalance
                End If
                If IsNumeric(mdAboveAMT) Then
                    .Parameters.Add("@AboveAMT", SqlDbType.Decimal, 9).Value = mdAboveAMT
                End If

            End With
            sdaAR.Fill(ds, "AR290")
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

#End Region

#Region " AddSelectCommand_parm "
	''' <summary>
	''' Binds the filter values for CreateDataSet. The five base parameters are added every time
	''' whether or not the chosen SQL uses them, while the customer-ID parameters are added only
	''' under the same conditions that append their clauses.
	''' </summary>
	Private Sub AddSelectCommand_parm(ByVal cmd As SqlCommand)
		With cmd
			.Parameters.Add("@BegID", SqlDbType.VarChar, 10)
			.Parameters.Add("@EndID", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndDate", SqlDbType.DateTime, 10)
			.Parameters.Add("@CustomerAttribName", SqlDbType.NVarChar, 12)

			.Parameters("@BegID").Value = mstrBegID
			.Parameters("@EndID").Value = mstrEndID
            .Parameters("@BegDate").Value = mstrBegDate
            .Parameters("@EndDate").Value = mstrEndDate
			' The name is wrapped in % for a substring match; with no name set the LIKE clause is
			' left out, so the resulting pattern goes unused.
			.Parameters("@CustomerAttribName").Value = "%" & mStrCustomerName & "%"

			If mstrBegCustomerID <> "" Then
				.Parameters.Add("@BegCustomerID", SqlDbType.VarChar, 8).Value = mstrBegCustomerID
			End If

			If mstrEndCustomerID <> "" Then
				' Appends character 255 to the customer-ID upper bound so that longer IDs
				' beginning with the entered value still satisfy "<=" when that character sorts
				' last.
				.Parameters.Add("@EndCustomerID", SqlDbType.VarChar, 8).Value = mstrEndCustomerID & Chr(255)
			End If
		End With

	End Sub
#End Region

End Class
