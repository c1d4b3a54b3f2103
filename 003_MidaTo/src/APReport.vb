' Builds accounts payable report data sets from the purchase, payment and supplier tables. Callers
' set the ID range, date range, supplier name filter and unpaid flag through the properties. They
' then call CreateDataSet for a plain report, or CreateDsAP230 or CreateDsAP280 for reports that
' add running totals in memory. CreateDsAP280 builds on CreateDataSet's AP280 table and adds
' opening balances per supplier. CreateDsAP230 fills the typed dsAP230 set from two readers that
' share one connection field. The date setters fall back to stored procedure results when given a
' non-date, using pay dates or purchase dates depending on the property.
Option Strict On

Imports SBPDAL

Public Class APReport
    Inherits SBPDAL.DataObject
    ''' <summary>
    ''' Shared by the two commands of CreateDsAP230; each reader closes it when it closes, which
    ''' lets the next command reopen it.
    ''' </summary>
    Dim cnKS As New SqlClient.SqlConnection()
    Dim cmdSQL1 As New SqlClient.SqlCommand()
    Dim cmdSQL2 As New SqlClient.SqlCommand()
    Dim sdaPA As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Captured once when the object is built; CreateDataSet and both CreateDs methods use this
    ''' copy, while the stored procedure helpers read MyBase.ConnectionString each time.
    ''' </summary>
    Private strConnectionString As String = MyBase.ConnectionString
    Private mstrBegID As String = ""
    ''' <summary>
    ''' Until EndID is set, the upper ID bound is Chr(255) alone.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "9999/12/31"
    Private mstrSupplier As String = ""
    ''' <summary>
    ''' When True, AP220 keeps only purchases whose AccountPayable minus Paid is not zero.
    ''' </summary>
    Private mblnUnPaid As Boolean = False

    Public Property BegDate() As String
        Get
            Return mstrBegDate
        End Get
        Set(ByVal Value As String)
            ' IIf evaluates both branches, so sp_GetPayDate runs on every set, even for a valid
            ' date. Its result is kept only when Value is not a date, and the fixed date covers a
            ' call that returned Nothing.
            mstrBegDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure("Min")))
            If Not IsDate(mstrBegDate) Then mstrBegDate = "1911/01/01"
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return mstrEndDate
        End Get

        Set(ByVal Value As String)
            ' Falls back to the latest pay date from sp_GetPayDate, then to 9999/12/31.
            mstrEndDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure("Max")))
            If Not IsDate(mstrEndDate) Then mstrEndDate = "9999/12/31"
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
            ' Appends Chr(255), the character the default holds, so the bound is the given ID
            ' followed by that character.
            mstrEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property SupplierName() As String
        Set(ByVal Value As String)
            ' Stored bare. AddSelectCommand_parm wraps it in % for CreateDataSet, but
            ' CreateDsAP230 and CreateDsAP280 bind it without wildcards.
            mstrSupplier = Value
        End Set
    End Property
    '-----
    Public Property BegPurchaseDate() As String
        Get
            BegPurchaseDate = mstrBegDate
        End Get
        Set(ByVal Value As String)
            ' Writes the same field as BegDate; only the fallback differs, taking the earliest
            ' purchase date from sp_GetPurchaseDate. Whichever of the two setters runs last
            ' decides the value.
            mstrBegDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure2("Min")))
            If Not IsDate(mstrBegDate) Then mstrBegDate = "1911/01/01"
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property

    Public Property EndPurchaseDate() As String
        Get
            EndPurchaseDate = mstrEndDate
        End Get

        Set(ByVal Value As String)
            ' Same as EndDate but falls back to the latest purchase date, and shares the same
            ' field.
            mstrEndDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure2("Max")))
            If Not IsDate(mstrEndDate) Then mstrEndDate = "9999/12/31"
            mstrEndDate = Format(mstrEndDate, "Short Date")
        End Set
    End Property
    '---
    Public WriteOnly Property UnPaid() As Boolean
        Set(ByVal Value As Boolean)
            mblnUnPaid = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds one report table, named by strReportName, from the filters set through the
    ''' properties. An unknown report name or a failed query reaches the caller as an exception.
    ''' </summary>
    Public Function CreateDataSet(ByVal strReportName As String) As DataSet
        Dim ds As New DataSet
        Dim strT As String = ""
        Dim strSQL As New System.Text.StringBuilder()
        Try
            strSQL.Remove(0, strSQL.Length())
            ' Each case only picks the table name and query text; the one adapter built after the
            ' Select runs it with all five parameters bound.
            Select Case strReportName
                Case "AP210"
                    ' AP210 returns payments between the ID bounds and dates; the inner join drops
                    ' payments with no matching supplier.
                    strT = "AP210"
                    strSQL.Append("SELECT M.PayDate, M.PaymentID, M.SupplierID, S.SupplierAttribName, M.PayCash, ")
                    strSQL.Append("M.PayCheck, M.Discount, M.Remittance, M.Prepaid, M.Others, M.PayAmount, M.TotalBalance, M.PrepaidType ")
                    strSQL.Append("FROM AccountPayableMaster M INNER JOIN Supplier S ON M.SupplierID = S.SupplierID ")
                    strSQL.Append("WHERE PaymentID>=@BegID And PaymentID <=@EndID ")
                    If mstrBegDate <> "" Then strSQL.Append("And PayDate>=@BegDate ")
                    If mstrEndDate <> "" Then strSQL.Append("And PayDate<=@EndDate ")
                    If mstrSupplier <> "" Then strSQL.Append("And SupplierAttribName LIKE @SupplierName ")
                Case "AP220"
                    strT = "PurchaseMaster"
                    ' The left join keeps purchases whose supplier is missing. UnPaid is
                    ' AccountPayable minus Paid, e.g. 1000 payable and 400 paid gives 600.
                    strSQL.Append("SELECT Supplier.SupplierName, Supplier.InvoiceNo AS UnifyNo, Supplier.ContactName1, Supplier.CompanyAddress, PurchaseMaster.PurchaseID, PurchaseMaster.PurchaseDate, PurchaseMaster.SupplierID, PurchaseMaster.PurchaseProperty, PurchaseMaster.EmployeeID, PurchaseMaster.InvoiceNo, PurchaseMaster.InvoiceDate, PurchaseMaster.SubTotal, PurchaseMaster.ValueAddTax, PurchaseMaster.Amount, PurchaseMaster.AccountPayable, PurchaseMaster.Paid, PurchaseMaster.LimitDate, PurchaseMaster.UserNo, PurchaseMaster.ModUser, PurchaseMaster.TaxType, PurchaseMaster.Notes, PurchaseMaster.VoucID, PurchaseMaster.AccountPayable - PurchaseMaster.Paid AS UnPaid, Supplier.SupplierID AS Expr1 ")
                    strSQL.Append("FROM PurchaseMaster LEFT JOIN Supplier ON PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    strSQL.Append("WHERE PurchaseID>=@BegID And PurchaseID<=@EndID ")
                    If mstrBegDate <> "" Then strSQL.Append("And PurchaseDate>=@BegDate ")
                    If mstrEndDate <> "" Then strSQL.Append("And PurchaseDate<=@EndDate ")
                    If mstrSupplier <> "" Then strSQL.Append("And SupplierAttribName LIKE @SupplierName ")
                    If mblnUnPaid Then strSQL.Append("And (PurchaseMaster.AccountPayable - PurchaseMaster.Paid) <>0 ")
                Case "AP240"
                    strT = "AP240"
                    ' AP240 returns suppliers with a nonzero Prepaid balance, ranged by SupplierID
                    ' rather than a document ID; the dates are not used.
                    strSQL.Append("SELECT SupplierID, SupplierAttribName, Prepaid AS Advance FROM Supplier ")
                    strSQL.Append("WHERE (Prepaid <> 0) AND SupplierID>=@BegID And SupplierID<=@EndID ")
                    If mstrSupplier <> "" Then strSQL.Append("And SupplierAttribName LIKE @SupplierName ")
                Case "AP280"
                    strT = "AP280"
                    ' The DataSet is named AP280 as well as the table. APBegging is a 0
                    ' placeholder that CreateDsAP280 later fills per supplier. Rows here are
                    ' limited by date only, not by ID.
                    ds.DataSetName = strT
                    strSQL.Append("SELECT 0 AS APBegging, Supplier.SupplierAttribName, PurchaseMaster.PurchaseID, PurchaseMaster.PurchaseDate, PurchaseMaster.SupplierID, PurchaseMaster.PurchaseProperty, PurchaseMaster.EmployeeID, PurchaseMaster.InvoiceNo, PurchaseMaster.InvoiceDate, PurchaseMaster.SubTotal, PurchaseMaster.ValueAddTax, PurchaseMaster.Amount, PurchaseMaster.AccountPayable, PurchaseMaster.Paid, PurchaseMaster.LimitDate, PurchaseMaster.UserNo, PurchaseMaster.ModUser, PurchaseMaster.TaxType, PurchaseMaster.Notes, PurchaseMaster.VoucID, Supplier.SupplierID AS Expr1 ")
                    strSQL.Append("FROM PurchaseMaster INNER JOIN Supplier ON PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    strSQL.Append("WHERE PurchaseMaster.PurchaseDate>=@BegDate And PurchaseMaster.PurchaseDate<=@EndDate ")
                    If mstrSupplier <> "" Then strSQL.Append("And SupplierAttribName LIKE @SupplierName ")
                    strSQL.Append("ORDER BY PurchaseMaster.SupplierID ")
            End Select
            sdaPA = New SqlClient.SqlDataAdapter(strSQL.ToString(), strConnectionString)
            AddSelectCommand_parm(sdaPA.SelectCommand)
            ' Fill creates a table named strT when the DataSet has none, so the table name comes
            ' from the case above.
            sdaPA.Fill(ds, strT)
        Catch ex As Exception
            Throw
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Builds a period summary per supplier in dsAP230's AP230 table. Purchases up to the end date
    ''' add to APBeginning when dated before BegDate and to APPeriod otherwise. Payments up to the
    ''' end date subtract their TotalBalance from APBeginning when dated before BegDate and add to
    ''' APPay otherwise. APBalance is then APBeginning + APPeriod - APPay. Example: 100 bought
    ''' before the range, 50 in it, 30 paid before and 20 in it gives 70, 50 and 20, and a balance
    ''' of 100.
    ''' </summary>
    Public Function CreateDsAP230() As DataSet
        '應付帳款期末餘額表
        Dim ds As New dsAP230
        Dim drNew As DataRow
        Dim tblPayment As DataTable
        Dim dvPayment As DataView
        Dim sqlReader As SqlClient.SqlDataReader
        Dim intRowIndex As Integer
        Dim strSQL As String
        Dim dtBeg, dtEnd As Date
        strSQL = "SELECT PurchaseMaster.PurchaseDate, PurchaseMaster.SupplierID, Supplier.SupplierAttribName, PurchaseMaster.AccountPayable " & _
                    "FROM PurchaseMaster INNER JOIN Supplier ON PurchaseMaster.SupplierID = Supplier.SupplierID " & _
                    "WHERE (PurchaseMaster.PurchaseDate <= @sDate) "
        If mstrSupplier <> "" Then strSQL = strSQL + "And Supplier.SupplierAttribName LIKE @SupplierName "
        cmdSQL1.CommandText = strSQL
        cmdSQL1.Connection = cnKS
        ' Clearing first matters because cmdSQL1 is a field reused on each call; without it, each
        ' call would add another set of the same parameters.
        cmdSQL1.Parameters.Clear()
        cmdSQL1.Parameters.Add(New SqlClient.SqlParameter("@sDate", SqlDbType.DateTime, 8, "PurchaseDate"))
        ' Bound without % wildcards, so LIKE matches the supplier name against mstrSupplier as
        ' given; the condition is in the SQL only when a name is set.
        cmdSQL1.Parameters.Add(New SqlClient.SqlParameter("@SupplierName", SqlDbType.NVarChar, 10, "SupplierAttribName"))
        strSQL = "SELECT AccountPayableMaster.PayDate, AccountPayableMaster.SupplierID, Supplier.SupplierAttribName, AccountPayableMaster.TotalBalance " & _
                    "FROM AccountPayableMaster INNER JOIN Supplier ON AccountPayableMaster.SupplierID = Supplier.SupplierID " & _
                    "WHERE (AccountPayableMaster.PayDate <= @sDate) "
        If mstrSupplier <> "" Then strSQL = strSQL + "And Supplier.SupplierAttribName LIKE @SupplierName "
        cmdSQL2.CommandText = strSQL
        cmdSQL2.Connection = cnKS
        cmdSQL2.Parameters.Clear()
        cmdSQL2.Parameters.Add(New SqlClient.SqlParameter("@sDate", SqlDbType.DateTime, 8, "PayDate"))
        cmdSQL2.Parameters.Add(New SqlClient.SqlParameter("@SupplierName", SqlDbType.NVarChar, 10, "SupplierAttribName"))
        cnKS.ConnectionString = strConnectionString
        tblPayment = New DataTable()
        tblPayment = ds.Tables("AP230")
        dvPayment = tblPayment.DefaultView
        ' Sorting the view by SupplierID is what lets Find look up a supplier's row by its ID
        ' below.
        dvPayment.Sort = "SupplierID"
        ' CDate throws if a field holds text that is not a date; both starting values parse.
        dtBeg = CDate(mstrBegDate)
        dtEnd = CDate(mstrEndDate)
        ' Only the end date filters the query; the split at dtBeg happens in the loop, so rows
        ' before the range are read too.
        cmdSQL1.Parameters("@sDate").Value = dtEnd
        cmdSQL1.Parameters("@SupplierName").Value = mstrSupplier
        cnKS.Open()
        ' CloseConnection makes closing the reader close cnKS, which is why cnKS.Open can be
        ' called again for the second command.
        sqlReader = cmdSQL1.ExecuteReader(CommandBehavior.CloseConnection)
        Do While sqlReader.Read()
            ' GetString(1) reads SupplierID, which must be a non-null string. A supplier seen for
            ' the first time gets a zeroed row.
            intRowIndex = dvPayment.Find(sqlReader.GetString(1))
            If intRowIndex = -1 Then
                drNew = tblPayment.NewRow()
                drNew("SupplierID") = sqlReader.GetString(1)
                drNew("SupplierAttribName") = sqlReader(2)
                drNew("APBeginning") = 0
                drNew("APPeriod") = 0
                drNew("APPay") = 0
                drNew("APBalance") = 0
                tblPayment.Rows.Add(drNew)
            End If
            ' Find runs again because adding a row changes the view, and the index from the first
            ' Find was -1 for a new supplier.
            intRowIndex = dvPayment.Find(sqlReader.GetString(1))
            If intRowIndex <> -1 Then
                With dvPayment.Item(intRowIndex)
                    .BeginEdit()
                    'Add Purchase Amount
                    If sqlReader.GetDateTime(0) < dtBeg Then
                        .Item("APBeginning") = CDec(.Item("APBeginning")) + sqlReader.GetDecimal(3)
                    Else
                        .Item("APPeriod") = CDec(.Item("APPeriod")) + sqlReader.GetDecimal(3)
                    End If
                    .EndEdit()
                End With
            End If
        Loop
        sqlReader.Close()

        ' Payments are filtered and split with the same two dates as purchases.
        cmdSQL2.Parameters("@sDate").Value = dtEnd
        cmdSQL2.Parameters("@SupplierName").Value = mstrSupplier
        cnKS.Open()
        sqlReader = cmdSQL2.ExecuteReader(CommandBehavior.CloseConnection)
        Do While sqlReader.Read()
            intRowIndex = dvPayment.Find(sqlReader.GetString(1))
            If intRowIndex = -1 Then
                drNew = tblPayment.NewRow()
                drNew("SupplierID") = sqlReader.GetString(1)
                drNew("SupplierAttribName") = sqlReader(2)
                drNew("APBeginning") = 0
                drNew("APPeriod") = 0
                drNew("APPay") = 0
                drNew("APBalance") = 0
                tblPayment.Rows.Add(drNew)
            End If
            intRowIndex = dvPayment.Find(sqlReader.GetString(1))
            If intRowIndex <> -1 Then
                With dvPayment.Item(intRowIndex)
                    .BeginEdit()
                    If sqlReader.GetDateTime(0) < dtBeg Then
                        ' Payments made before the range reduce the opening balance instead of
                        ' counting as period payments.
                        .Item("APBeginning") = CDec(.Item("APBeginning")) - sqlReader.GetDecimal(3)
                    Else
                        .Item("APPay") = CDec(.Item("APPay")) + sqlReader.GetDecimal(3)
                    End If
                    .EndEdit()
                End With
            End If
        Loop
        sqlReader.Close()
        ' Runs after both readers, so each row gets its balance, including suppliers with only
        ' purchases or only payments.
        For Each drNew In tblPayment.Rows
            drNew.BeginEdit()
            drNew("APBalance") = CDec(drNew("APBeginning")) + CDec(drNew("APPeriod")) - CDec(drNew("APPay"))
            drNew.EndEdit()
        Next drNew
        Return ds
    End Function

    ''' <summary>
    ''' Starts from CreateDataSet("AP280"), whose purchase rows in the date range all carry
    ''' APBegging 0. It then reads each supplier's unpaid total from purchases before BegDate and
    ''' stores it as APBegging. A supplier with an opening balance but no purchases in the range
    ''' gets a new row with PurchaseProperty "1" and zero amounts, so it still appears in the
    ''' report.
    ''' </summary>
    Public Function CreateDsAP280() As DataSet
        '應付帳款餘額日報表
        Dim ds As New DataSet()
        Dim tblPayment As DataTable
        Dim dvPayment As DataView
        ds = CreateDataSet("AP280")
        tblPayment = ds.Tables("AP280")
        dvPayment = tblPayment.DefaultView
        dvPayment.Sort = "SupplierID"
        Dim cnSQL As New SqlClient.SqlConnection(strConnectionString)
        Dim cmdSQLCommand As SqlClient.SqlCommand
        Dim drNew As DataRow
        Dim intRowIndex As Integer
        Dim dr As SqlClient.SqlDataReader
        Dim strSQL As String = ""
        cnSQL.Open()
        strSQL += "SELECT DISTINCT PurchaseMaster.SupplierID, SupplierAttribName,"
        ' Sums AccountPayable minus Paid per supplier, counting only purchases not fully settled;
        ' e.g. two earlier purchases owing 300 and 200 give APBegging 500.
        strSQL += "Sum (AccountPayable - Paid) AS APBegging "
        strSQL += "FROM PurchaseMaster LEFT JOIN Supplier ON PurchaseMaster.SupplierID = Supplier.SupplierID "
        strSQL += "WHERE (AccountPayable - Paid) <> 0 "
        strSQL += "And PurchaseMaster.PurchaseDate<@BegDate "
        If mstrSupplier <> "" Then
            strSQL += "And SupplierAttribName LIKE @SupplierName "
        End If
        strSQL += "GROUP  BY PurchaseMaster.SupplierID,SupplierAttribName"
        cmdSQLCommand = New SqlClient.SqlCommand(strSQL, cnSQL)
        cmdSQLCommand.Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
        cmdSQLCommand.Parameters.Add("@SupplierName", SqlDbType.NVarChar, 10)
        cmdSQLCommand.Parameters("@BegDate").Value = mstrBegDate
        ' Bound without % wildcards, unlike in CreateDataSet, so the name filter here matches
        ' mstrSupplier as given.
        cmdSQLCommand.Parameters("@SupplierName").Value = mstrSupplier
        dr = cmdSQLCommand.ExecuteReader(CommandBehavior.CloseConnection)
        While dr.Read()
            ' The left join can return a null SupplierID for purchases without a supplier; such
            ' groups are skipped.
            If Not IsDBNull(dr.Item(0)) Then
                intRowIndex = dvPayment.Find(dr.GetString(0))
                If intRowIndex = -1 Then
                    drNew = tblPayment.NewRow
                    drNew("SupplierID") = dr.GetString(0)
                    drNew("SupplierAttribName") = dr(1)
                    drNew("PurchaseProperty") = "1"
                    drNew("APBegging") = dr.GetDecimal(2)
                    drNew("SubTotal") = 0
                    drNew("Amount") = 0
                    drNew("ValueAddTax") = 0
                    drNew("AccountPayable") = 0
                    drNew("Paid") = 0
                    tblPayment.Rows.Add(drNew)
                Else
                    ' For a supplier that already has purchase rows in the range, the opening
                    ' balance goes onto the one row Find returns and its other rows stay at 0.
                    ' Summing APBegging over a supplier's rows therefore counts the balance once.
                    drNew = dvPayment(intRowIndex).Row
                    drNew.BeginEdit()
                    drNew("APBegging") = dr.GetDecimal(2)
                    drNew.EndEdit()
                End If
            End If
        End While
        dr.Close()
        Return ds
    End Function

    Private Sub AddSelectCommand_parm(ByVal cmd As SqlClient.SqlCommand)
        With cmd
            .Parameters.Add("@BegID", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegDate", SqlDbType.DateTime, 8)
            .Parameters.Add("@EndDate", SqlDbType.DateTime, 8)
            .Parameters.Add("@SupplierName", SqlDbType.NVarChar, 12)
            .Parameters("@BegID").Value = mstrBegID
            .Parameters("@EndID").Value = mstrEndID
            ' Dates are bound as text to DateTime parameters and converted when the command runs.
            .Parameters("@BegDate").Value = mstrBegDate
            .Parameters("@EndDate").Value = mstrEndDate
            .Parameters("@SupplierName").Value = "%" & mstrSupplier & "%"
        End With
    End Sub

    Private Function RunStoreProcedure(ByVal strMinMax As String) As String
        Dim cmd As SqlClient.SqlCommand
        Dim cn As SqlClient.SqlConnection
        cmd = New SqlClient.SqlCommand()
        cn = New SqlClient.SqlConnection(MyBase.ConnectionString)
        cn.Open()
        With cmd
            .Connection = cn
            .CommandText = "sp_GetPayDate"
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add(New SqlClient.SqlParameter("@MinMax", SqlDbType.NVarChar, 10))
            .Parameters("@MinMax").Value = strMinMax
            Try
                RunStoreProcedure = CStr(.ExecuteScalar())
            Catch ex As Exception
            End Try
        End With
        cn.Close()
    End Function

    ''' <summary>
    ''' Same as RunStoreProcedure but calls sp_GetPurchaseDate, for the BegPurchaseDate and
    ''' EndPurchaseDate setters.
    ''' </summary>
    Private Function RunStoreProcedure2(ByVal strMinMax As String) As String
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
        Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(MyBase.ConnectionString)
        cn.Open()
        With cmd
            .Connection = cn
            .CommandText = "sp_GetPurchaseDate"
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add(New SqlClient.SqlParameter("@MinMax", SqlDbType.NVarChar, 10))
            .Parameters("@MinMax").Value = strMinMax
            Try
                RunStoreProcedure2 = CStr(.ExecuteScalar())
            Catch ex As Exception
            End Try
        End With
        cn.Close()
    End Function

End Class
