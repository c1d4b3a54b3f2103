' Builds adjustment and purchase report data sets from SQL Server for two report codes. Callers
' set the adjustment number, ID range and date range through the properties before calling
' CreateDataSet. CreateDataSet reads those fields when it builds the query and binds its
' parameters, so the properties must be set first. When BegDate or EndDate is given text that is
' not a date, RunStoreProcedure asks a stored procedure for the earliest or latest date. A fixed
' date is the last fallback.
Option Strict On

Imports SBPDAL

Public Class ADReport
    Inherits SBPDAL.DataObject
    Private mstrBegID As String = ""
    ''' <summary>
    ''' Upper ID bound used by AD210; until EndID is set it holds Chr(255) alone.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    ''' <summary>
    ''' Date range used by AD210 until a setter replaces it; the EndDate setter falls back to
    ''' 9999/12/31, not to this field's 2070/12/31 starting value.
    ''' </summary>
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "2070/12/31"
    Private mstrAvgCost As String = "MAvgCost"
    Private mstrAdjustNo As String = ""
    ''' <summary>
    ''' Replaced by a new adapter on each CreateDataSet call, so after a call it holds the adapter
    ''' of the last report built.
    ''' </summary>
    Dim sdaAdjust As New SqlClient.SqlDataAdapter

    Public WriteOnly Property AdjustNo() As String
        Set(ByVal Value As String)
            mstrAdjustNo = Value
        End Set
    End Property
    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property
    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Appends Chr(255), the character the default holds, so the stored bound is the given
            ' ID followed by that character rather than the bare ID.
            mstrEndID = Value & Chr(255)
        End Set
    End Property


    Public Property BegDate() As String
        Get
            Return mstrBegDate
        End Get
        Set(ByVal Value As String)
            ' IIf evaluates both branches, so RunStoreProcedure("Min") opens a connection and runs
            ' even when Value is a valid date; its result is kept only when Value is not a date.
            ' Example: an empty Value takes the earliest date the procedure returns.
            mstrBegDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure("Min")))
            ' RunStoreProcedure returns Nothing when the procedure call fails, and IsDate is False
            ' for that, so the fixed date is used then.
            If Not IsDate(mstrBegDate) Then mstrBegDate = "1911/01/01"
            mstrBegDate = Format(mstrBegDate, "Short Date")
        End Set
    End Property
    Public Property EndDate() As String
        Get
            Return mstrEndDate
        End Get
        Set(ByVal Value As String)
            ' Same pattern as BegDate with the "Max" query; both IIf branches run here too.
            mstrEndDate = CStr(IIf(IsDate(Value), Value, RunStoreProcedure("Max")))
            If Not IsDate(mstrEndDate) Then mstrEndDate = "9999/12/31"
            mstrEndDate = Format(mstrEndDate, "Short Date")
        End Set
    End Property
    Private Function RunStoreProcedure(ByVal strMinMax As String) As String
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
        Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(MyBase.ConnectionString)
        cn.Open()
        With cmd
            .Connection = cn
            .CommandText = "sp_GetPurchaseAdjustDate"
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
    ''' Returns a DataSet with one table for AD102 or AD210; any other report name returns an empty
    ''' DataSet with no table.
    ''' </summary>
    Public Function CreateDataSet(ByVal strReportName As String) As DataSet
        Dim ds As New DataSet
        Dim strT As String = ""
        Dim strSQL As New System.Text.StringBuilder()
        Dim cnString As String = MyBase.ConnectionString
        Try
            strSQL.Remove(0, strSQL.Length())
            Select Case strReportName
                Case "AD102"
                    ' AD102 fills a table named AdjustMaster with the detail rows of the one
                    ' adjustment in mstrAdjustNo, joined to its master date and product name.
                    strT = "AdjustMaster"
                    strSQL.Append("Select AdjustMaster.AdjustDate,AdjustDetail.AdjustNo,AdjustDetail.ProductID,FinalQTY,FinalCost,AdjustQTY,AdjustCost,AdjustDetail.Notes,ProductName ")
                    strSQL.Append("FROM AdjustDetail INNER JOIN AdjustMaster ON AdjustDetail.AdjustNo = AdjustMaster.AdjustNo ")
                    strSQL.Append("INNER JOIN Product ON AdjustDetail.ProductID =  Product.ProductID ")
                    strSQL.Append("WHERE AdjustDetail.AdjustNo=@AdjustNo ")
                    sdaAdjust = New SqlClient.SqlDataAdapter(strSQL.ToString(), MyBase.ConnectionString)
                    sdaAdjust.SelectCommand.Parameters.Add("@AdjustNo", SqlDbType.VarChar, 10)
                    sdaAdjust.SelectCommand.Parameters("@AdjustNo").Value = mstrAdjustNo
                    sdaAdjust.Fill(ds, strT)
                Case "AD210"
                    strT = "PurchaseMaster"
                    strSQL.Append("SELECT Product.ProductName, PurchaseMaster.PurchaseID, PurchaseMaster.PurchaseDate, PurchaseMaster.SupplierID, PurchaseMaster.PurchaseProperty, PurchaseMaster.EmployeeID, PurchaseMaster.InvoiceNo, PurchaseMaster.InvoiceDate, PurchaseMaster.SubTotal, PurchaseMaster.ValueAddTax, PurchaseMaster.Amount, PurchaseMaster.AccountPayable, PurchaseMaster.Paid, PurchaseMaster.LimitDate, PurchaseMaster.UserNo, PurchaseMaster.ModUser, PurchaseMaster.TaxType, PurchaseMaster.Notes, PurchaseMaster.VoucID, PurchaseDetail.SEQ, PurchaseDetail.ProductID, PurchaseDetail.PurchaseQuantity, PurchaseDetail.Unit, PurchaseDetail.PurchaseUnitPrice, PurchaseDetail.PurchaseAmount,")
                    strSQL.Append("Supplier.SupplierAttribName,PurchaseDetail.DiscountRate FROM PurchaseMaster ")
                    strSQL.Append("INNER JOIN PurchaseDetail ON PurchaseMaster.PurchaseID = PurchaseDetail.PurchaseID ")
                    strSQL.Append("INNER JOIN Product ON PurchaseDetail.ProductID = Product.ProductID ")
                    strSQL.Append("LEFT OUTER JOIN Supplier ON PurchaseMaster.SupplierID = Supplier.SupplierID ")
                    strSQL.Append("WHERE PurchaseMaster.PurchaseID>=@BegPurchaseID  And PurchaseMaster.PurchaseID<=@EndPurchaseID ")
                    ' Only purchases with PurchaseProperty '4' are reported, between the ID bounds
                    ' inclusive.
                    strSQL.Append("And PurchaseMaster.PurchaseProperty='4' ")
                    ' The date fields start non-empty and the setters never leave them empty, so
                    ' these conditions are normally part of the query.
                    If mstrBegDate <> "" Then strSQL.Append("And PurchaseDate>=@BegPurchaseDate ")
                    If mstrEndDate <> "" Then strSQL.Append("And PurchaseDate<=@EndPurchaseDate ")
                    sdaAdjust = New SqlClient.SqlDataAdapter(strSQL.ToString(), cnString)
                    AddSelectCommand_parm(sdaAdjust.SelectCommand)
                    sdaAdjust.Fill(ds, strT)
            End Select

        Catch ex As SqlClient.SqlException
            ' Only SqlException is caught here, and it is rethrown unchanged; other exceptions
            ' pass to the caller as well.
            Dim strTmp As String = ex.Message
            Throw
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Binds the ID and date fields to the AD210 query parameters. The dates are bound as strings
    ''' to DateTime parameters, so they must be text that the parameter conversion can read as
    ''' dates.
    ''' </summary>
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlClient.SqlCommand)
        With cmd
            .Parameters.Add("@BegPurchaseID", SqlDbType.NVarChar, 10)
            .Parameters.Add("@EndPurchaseID", SqlDbType.NVarChar, 10)
            .Parameters.Add("@BegPurchaseDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndPurchaseDate", SqlDbType.DateTime, 10)
            .Parameters("@BegPurchaseID").Value = mstrBegID
            .Parameters("@EndPurchaseID").Value = mstrEndID
            .Parameters("@BegPurchaseDate").Value = mstrBegDate
            .Parameters("@EndPurchaseDate").Value = mstrEndDate

            .Parameters.Add("@AdjustNo", SqlDbType.VarChar, 10)
            .Parameters("@AdjustNo").Value = mstrAdjustNo
        End With
    End Sub

End Class
