' Reads and writes invoice headers and their line items in SQL Server through two data adapters,
' and also builds flat report datasets and next-number values for invoices. The write-only
' properties store filter values in fields that CreateDataSet and CreateRPTDataSet turn into WHERE
' clauses, and AddSelectCommand_parm binds those fields as parameters. CreateDataSet is the only
' code that creates the two adapters, and SetSqlCommand then gives them insert, update and delete
' commands, so the update methods depend on it having run. UpdateDataSet calls CreateDataSet
' itself when either adapter is missing. Most failures go to SetErrorMsg, and the Boolean write
' methods then return False instead of throwing.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Security
Imports SBPDAL

''' <summary>
''' Data-access class on DALBase. The base supplies ConnectionString, SetErrorMsg and
''' CreateDataRelation, and this class overrides CreateDataSet, UpdateDataSet and the RunAddData,
''' RunDeleteData and RunModifyData members declared there.
''' </summary>
Public Class IV100
    Inherits DALBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' Set once in the constructor from the base's ConnectionString. Both adapters use it, and so
    ''' does the shared connection built in SetSqlCommand.
    ''' </summary>
    Private strConnectionString As String

    ''' <summary>
    ''' The fill and update code both look tables up by these names, so a dataset passed to the
    ''' update methods must use the same table names.
    ''' </summary>
    Const MasterTableName As String = "InvoiceMaster"
    Const DetailTableName As String = "InvoiceDetail"

    ''' <summary>
    ''' Only CreateDataSet creates these adapters. They are kept between calls so the update methods
    ''' can reuse the SELECT, INSERT, UPDATE and DELETE commands attached to them.
    ''' </summary>
    Private sdaInvoiceMaster As SqlClient.SqlDataAdapter
    Private sdaInvoiceDetail As SqlClient.SqlDataAdapter
#End Region

#Region " Variable For Report"
    ''' <summary>
    ''' Filter values shared by the editing queries and the report queries. The date defaults run
    ''' from 1911/1/1 to 9999/12/31, so an unset date filter leaves the range open. A DBType of "0"
    ''' puts no type limit in SetSQL and makes CreateRPTDataSet read both types.
    ''' </summary>
    Private mstrUnifyNo As String = "" '統一編號
    Private mstrDBType As String = "0" '資料類型
    Private mstrBegInvNo As String = ""   '起條碼
    Private mstrEndInvNo As String = Chr(255)   '迄條碼
    Private mstrBegInvDate As String = "1911/1/1" '起展期
    Private mstrEndInvDate As String = "9999/12/31"   '訖展期
#End Region


    Public Sub New()
        strConnectionString = ConnectionString
    End Sub

#Region "Create DataSet "
    Public WriteOnly Property DBType() As String
        Set(ByVal Value As String)
            mstrDBType = Value
        End Set
    End Property

    Public WriteOnly Property UnifyNo() As String
        Set(ByVal Value As String)
            mstrUnifyNo = Value
        End Set
    End Property
    Public WriteOnly Property BegInvNo() As String
        Set(ByVal Value As String)
            mstrBegInvNo = Value
        End Set
    End Property
    Public WriteOnly Property EndInvNo() As String
        Set(ByVal Value As String)
            ' The stored upper bound is the given value with Chr(255) appended, so it is one
            ' character longer than the text the caller passed.
            mstrEndInvNo = Value & Chr(255)
        End Set
    End Property
    Public WriteOnly Property BegInvDate() As String
        Set(ByVal Value As String)
            ' IsDate rejects some text, an empty string among it, and any such value is replaced
            ' by the wide default before formatting. The date clauses therefore always get a
            ' value.
            mstrBegInvDate = If(IsDate(Value), Value, "1911/1/1")
            mstrBegInvDate = Format(mstrBegInvDate, "Short Date")
        End Set
    End Property
    Public WriteOnly Property EndInvDate() As String
        Set(ByVal Value As String)
            ' Same fallback as BegInvDate, using the latest default date.
            mstrEndInvDate = If(IsDate(Value), Value, "9999/12/31")
            mstrEndInvDate = Format(mstrEndInvDate, "Short Date")
        End Set
    End Property

    ''' <summary>
    ''' Runs two SELECTs that share the same filter clauses: invoice headers joined to customer and
    ''' supplier, then their lines joined to product names. The detail query inner-joins
    ''' InvoiceMaster and repeats the criteria, so it returns only lines whose headers fall in the
    ''' same range. Errors go to SetErrorMsg, and the dataset is returned with whatever was filled.
    ''' SetSqlCommand runs last so the new adapters get their write commands.
    ''' </summary>
    Public Overrides Function CreateDataSet() As DataSet
        Dim dsReturn As New DataSet
        Dim strCriteria As String = ""
        Dim strSQL As New StringBuilder
        Dim tblMaster As DataTable
        Dim tblDetail As DataTable

        ' Built once and appended to both queries. Its clauses begin with And, so each must follow
        ' the fixed InvoiceNo range condition.
        strCriteria = SetSQL()
        '主檔
        Try
            strSQL.Remove(0, strSQL.Length)
            ' Style 111 turns InvoiceDate into yyyy/mm/dd text, so the master table holds it as a
            ' string column, not a date.
            strSQL.Append("SELECT InvoiceBill, InvoiceMaster.InvoiceNo, DBType, CONVERT (varchar ,InvoiceMaster.InvoiceDate,111) AS InvoiceDate, InvoiceType, InvoiceMaster.CustomerID, InvoiceMaster.SupplierID, TaxType, SumSaleAMT, SumTax, SumAMT, InvoiceMaster.Notes, ")
            strSQL.Append("CustomerAttribName,SupplierAttribName ")
            strSQL.Append("FROM InvoiceMaster ")
            strSQL.Append("LEFT OUTER JOIN Customer ON InvoiceMaster.CustomerID = Customer.CustomerID ")
            strSQL.Append("LEFT OUTER JOIN Supplier ON InvoiceMaster.SupplierID = Supplier.SupplierID  ")
            strSQL.Append("WHERE InvoiceMaster.InvoiceNo >=@BegInvNo And InvoiceMaster.InvoiceNo<=@EndInvNo ")
            strSQL.Append(strCriteria)
            strSQL.Append("Order by InvoiceMaster.InvoiceNo ")
            'Create dataAdapter
            sdaInvoiceMaster = New SqlClient.SqlDataAdapter(strSQL.ToString, strConnectionString)
            '加入傳遞參數
            AddSelectCommand_parm(sdaInvoiceMaster.SelectCommand)

            'Create the SelectCommand
            sdaInvoiceMaster.Fill(dsReturn, MasterTableName)

            '明細檔
            strSQL.Remove(0, strSQL.Length)
            ' The inner join to Product drops any line whose ProductID has no Product row.
            strSQL.Append("SELECT InvoiceDetail.InvoiceBill, SEQ, InvoiceDetail.ProductID, QTY, InvoiceDetail.Unit, InvoiceDetail.Price, SaleAMT, InvoiceDetail.Notes,ProductName FROM InvoiceDetail ")
            strSQL.Append("INNER JOIN Product ON InvoiceDetail.ProductID = Product.ProductID ")
            strSQL.Append("INNER JOIN InvoiceMaster ON InvoiceMaster.InvoiceBill = InvoiceDetail.InvoiceBill ")
            strSQL.Append("LEFT OUTER JOIN Customer ON InvoiceMaster.CustomerID = Customer.CustomerID ")
            strSQL.Append("LEFT OUTER JOIN Supplier ON InvoiceMaster.SupplierID = Supplier.SupplierID  ")
            strSQL.Append("WHERE InvoiceMaster.InvoiceNo >=@BegInvNo And InvoiceMaster.InvoiceNo<=@EndInvNo ")
            strSQL.Append(strCriteria)
            strSQL.Append("Order by InvoiceDetail.InvoiceBill, InvoiceDetail.SEQ ")
            'Create dataAdapter
            sdaInvoiceDetail = New SqlClient.SqlDataAdapter(strSQL.ToString, strConnectionString)
            '加入傳遞參數
            AddSelectCommand_parm(sdaInvoiceDetail.SelectCommand)

            'Create the SelectCommand
            sdaInvoiceDetail.Fill(dsReturn, DetailTableName)

            tblMaster = dsReturn.Tables(MasterTableName)
            tblDetail = dsReturn.Tables(DetailTableName)
            Dim strParentColumn As String = "InvoiceBill"
            Dim strChildColumn As String = "InvoiceOrder"
            Dim myRelation As DataRelation

            'Create the relation
            myRelation = CreateDataRelation(tblMaster, tblDetail, strParentColumn, strChildColumn)
            'Add the relation to the DataSet
            dsReturn.Relations.Add(myRelation)

            'Fill the Table
            sdaInvoiceDetail.Fill(dsReturn, "InvoiceMaster.InvoiceOrder")
        Catch ex As SqlException
            ' SQL errors are recorded with their error number; other exceptions are recorded by
            ' message only.
            SetErrorMsg(ex.Message, ex.Number)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try

        '設定各SQL Command
        SetSqlCommand()

        Return dsReturn
    End Function

    Private Function SetSQL() As String
        Dim strSQL As New StringBuilder

        If Not mstrDBType = "" Then
            strSQL.Append("And (InvoiceMaster.DBType = @DBType Or @DBType = '0' )  ")
        End If

        If Not mstrUnifyNo = "" Then
            strSQL.Append("And (Customer.InvoiceNo =@UnifyNo Or Supplier.InvoiceNo = @UnifyNo)  ")
        End If

        If Not mstrBegInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate>=@BegInvDate ")
        End If
        If Not mstrEndInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate<=@EndInvDate ")
        End If

        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Adds all six filter parameters whatever clauses SetSQL or the report builders appended, so
    ''' every clause that appears finds its value. The dates are passed as the strings held in the
    ''' fields, and the DateTime parameters carry them to the server.
    ''' </summary>
    Private Sub AddSelectCommand_parm(ByVal cmd As SqlClient.SqlCommand)
        With cmd
            .Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
            .Parameters.Add("@DBType", SqlDbType.VarChar, 1)
            .Parameters.Add("@BegInvNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@EndInvNo", SqlDbType.VarChar, 10)
            .Parameters.Add("@BegInvDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndInvDate", SqlDbType.DateTime, 10)

            .Parameters.Item("@UnifyNo").Value = Me.mstrUnifyNo
            .Parameters.Item("@DBType").Value = Me.mstrDBType
            .Parameters.Item("@BegInvNo").Value = mstrBegInvNo
            .Parameters.Item("@EndInvNo").Value = mstrEndInvNo
            .Parameters.Item("@BegInvDate").Value = mstrBegInvDate
            .Parameters.Item("@EndInvDate").Value = mstrEndInvDate
        End With
    End Sub

    ''' <summary>
    ''' Attaches delete, insert and update commands to both adapters so that Update can write
    ''' changes back. All six commands share one connection object. Each parameter names its source
    ''' column, so the adapter fills it from the row being written. The update commands find the row
    ''' through the Original version of its key, which lets the key change. For example, editing
    ''' InvoiceBill from A to B runs SET InvoiceBill = B WHERE InvoiceBill = A.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim sqlSelectCmd As SqlClient.SqlCommand
        Dim sqlUpdateCmd As SqlClient.SqlCommand
        Dim sqlInsertCmd As SqlClient.SqlCommand
        Dim sqlDeleteCmd As SqlClient.SqlCommand

        Dim strSQL As New StringBuilder
        Dim sqlConn As New SqlClient.SqlConnection(strConnectionString)

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("DELETE FROM InvoiceMaster WHERE InvoiceBill = @InvoiceBill ")
        sqlDeleteCmd = New SqlClient.SqlCommand(strSQL.ToString(), sqlConn)
        AddMasterParameters(sqlDeleteCmd)
        Me.sdaInvoiceMaster.DeleteCommand = sqlDeleteCmd

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("INSERT INTO InvoiceMaster(InvoiceBill, InvoiceNo, DBType, InvoiceDate, InvoiceType, CustomerID, SupplierID, TaxType, SumSaleAMT, SumTax, SumAMT, Notes)  ")
        strSQL.Append("VALUES (@InvoiceBill, @InvoiceNo, @DBType, @InvoiceDate, @InvoiceType, @CustomerID, @SupplierID, @TaxType, @SumSaleAMT, @SumTax, @SumAMT, @Notes) ")
        sqlInsertCmd = New SqlClient.SqlCommand(strSQL.ToString(), sqlConn)
        AddMasterParameters(sqlInsertCmd)
        Me.sdaInvoiceMaster.InsertCommand = sqlInsertCmd

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("UPDATE InvoiceMaster SET InvoiceBill = @InvoiceBill, InvoiceNo = @InvoiceNo, DBType = @DBType, InvoiceDate = @InvoiceDate, InvoiceType = @InvoiceType, CustomerID = @CustomerID, SupplierID = @SupplierID, TaxType = @TaxType, SumSaleAMT = @SumSaleAMT, SumTax = @SumTax, SumAMT = @SumAMT, Notes = @Notes ")
        strSQL.Append("WHERE InvoiceBill = @oldInvoiceBill ")
        sqlUpdateCmd = New SqlClient.SqlCommand(strSQL.ToString(), sqlConn)
        AddMasterParameters(sqlUpdateCmd)
        sqlUpdateCmd.Parameters.Add("@oldInvoiceBill", SqlDbType.VarChar, 12, "InvoiceBill")
        sqlUpdateCmd.Parameters("@oldInvoiceBill").SourceVersion = DataRowVersion.Original
        Me.sdaInvoiceMaster.UpdateCommand = sqlUpdateCmd

        strSQL.Remove(0, strSQL.Length)
        ' A detail row is identified by the pair InvoiceBill and SEQ, so both keys appear in the
        ' delete and update WHERE clauses.
        strSQL.Append("DELETE FROM InvoiceDetail WHERE InvoiceBill = @InvoiceBill AND SEQ = @SEQ ")
        sqlDeleteCmd = New SqlClient.SqlCommand(strSQL.ToString, sqlConn)
        AddDetailParameters(sqlDeleteCmd)
        Me.sdaInvoiceDetail.DeleteCommand = sqlDeleteCmd

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("INSERT INTO InvoiceDetail(InvoiceBill, SEQ, ProductID, QTY, Unit, Price, SaleAMT, Notes) ")
        strSQL.Append("VALUES (@InvoiceBill, @SEQ, @ProductID, @QTY, @Unit, @Price, @SaleAMT, @Notes) ")
        sqlInsertCmd = New SqlClient.SqlCommand(strSQL.ToString(), sqlConn)
        AddDetailParameters(sqlInsertCmd)
        Me.sdaInvoiceDetail.InsertCommand = sqlInsertCmd

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("UPDATE InvoiceDetail SET InvoiceBill = @InvoiceBill, SEQ = @SEQ, ProductID = @ProductID, QTY = @QTY, Unit = @Unit, Price = @Price, SaleAMT = @SaleAMT, Notes = @Notes ")
        strSQL.Append("WHERE InvoiceBill = @oldInvoiceBill And SEQ=@oldSEQ ")
        sqlUpdateCmd = New SqlClient.SqlCommand(strSQL.ToString(), sqlConn)
        AddDetailParameters(sqlUpdateCmd)
        sqlUpdateCmd.Parameters.Add("@oldInvoiceBill", SqlDbType.VarChar, 12, "InvoiceBill")
        ' @oldSEQ reads the Original value, like @oldInvoiceBill, so renumbering a line's SEQ
        ' still finds the stored row.
        sqlUpdateCmd.Parameters.Add("@oldSEQ", SqlDbType.Int, 4, "SEQ")
        sqlUpdateCmd.Parameters("@oldInvoiceBill").SourceVersion = DataRowVersion.Original
        sqlUpdateCmd.Parameters("@oldSEQ").SourceVersion = DataRowVersion.Original
        Me.sdaInvoiceDetail.UpdateCommand = sqlUpdateCmd

    End Sub

    ''' <summary>
    ''' Binds each InvoiceMaster column to a parameter of the same name that reads the current row
    ''' value. The three amount columns are decimals with precision 28 and scale 0.
    ''' </summary>
    Private Sub AddMasterParameters(ByVal cmd As SqlClient.SqlCommand)
        With cmd.Parameters
            .Add(New SqlClient.SqlParameter("@InvoiceBill", SqlDbType.VarChar, 12, "InvoiceBill"))
            .Add(New SqlClient.SqlParameter("@InvoiceNo", SqlDbType.VarChar, 10, "InvoiceNo"))
            .Add(New SqlClient.SqlParameter("@DBType", SqlDbType.VarChar, 1, "DBType"))
            .Add(New SqlClient.SqlParameter("@InvoiceDate", SqlDbType.DateTime, 8, "InvoiceDate"))
            .Add(New SqlClient.SqlParameter("@InvoiceType", SqlDbType.VarChar, 3, "InvoiceType"))
            .Add(New SqlClient.SqlParameter("@CustomerID", SqlDbType.VarChar, 8, "CustomerID"))
            .Add(New SqlClient.SqlParameter("@SupplierID", SqlDbType.VarChar, 8, "SupplierID"))
            .Add(New SqlClient.SqlParameter("@TaxType", SqlDbType.VarChar, 1, "TaxType"))
            .Add(New SqlClient.SqlParameter("@SumSaleAMT", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 28, 0, "SumSaleAMT", DataRowVersion.Current, Nothing))
            .Add(New SqlClient.SqlParameter("@SumTax", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 28, 0, "SumTax", DataRowVersion.Current, Nothing))
            .Add(New SqlClient.SqlParameter("@SumAMT", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 28, 0, "SumAMT", DataRowVersion.Current, Nothing))
            .Add(New SqlClient.SqlParameter("@Notes", SqlDbType.NVarChar, 100, "Notes"))

        End With
    End Sub

    ''' <summary>
    ''' Same pattern for InvoiceDetail. Price alone has scale 2; QTY and SaleAMT have scale 0.
    ''' </summary>
    Private Sub AddDetailParameters(ByVal cmd As SqlClient.SqlCommand)
        With cmd.Parameters
            .Add(New SqlClient.SqlParameter("@InvoiceBill", SqlDbType.VarChar, 12, "InvoiceBill"))
            .Add(New SqlClient.SqlParameter("@SEQ", SqlDbType.Int, 4, "SEQ"))
            .Add(New SqlClient.SqlParameter("@ProductID", SqlDbType.VarChar, 20, "ProductID"))
            .Add(New SqlClient.SqlParameter("@QTY", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 28, 0, "QTY", DataRowVersion.Current, Nothing))
            .Add(New SqlClient.SqlParameter("@Unit", SqlDbType.NVarChar, 50, "Unit"))
            .Add(New SqlClient.SqlParameter("@Price", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 28, 2, "Price", DataRowVersion.Current, Nothing))
            .Add(New SqlClient.SqlParameter("@SaleAMT", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 28, 0, "SaleAMT", DataRowVersion.Current, Nothing))
            .Add(New SqlClient.SqlParameter("@Notes", SqlDbType.NVarChar, 50, "Notes"))
        End With
    End Sub
#End Region

#Region " Report Data"
    ''' <summary>
    ''' Builds a flat report dataset in table IV100. IV100T reads header rows only, and IV100D reads
    ''' one row per line item with product details. DBType picks the source: "2" reads the
    ''' Supplier-joined invoices, "3" the Customer-joined ones, and "0" combines both. The header
    ''' report uses UNION, which drops duplicate rows. The line report uses UNION ALL, which keeps
    ''' every row, even two identical lines on one invoice.
    ''' </summary>
    Public Function CreateRPTDataSet(ByVal strReportName As String) As DataSet
        Dim dsReturn As New DataSet
        ' This local variable shadows the field and reads ConnectionString again.
        Dim strConnectionString As String = ConnectionString

        Dim strSQL As New StringBuilder
        Dim sdaDataAdapter As New SqlClient.SqlDataAdapter

        strSQL.Remove(0, strSQL.Length)

        Dim strTable As String
        Select Case strReportName
            Case "IV100T"
                strTable = "IV100"
                Select Case mstrDBType
                    Case "0"
                        strSQL.Append(SQLString_Delivery)
                        strSQL.Append("UNION ")
                        strSQL.Append(SQLString_Purchase)
                    Case "2"
                        strSQL.Append(SQLString_Purchase)
                    Case "3"
                        strSQL.Append(SQLString_Delivery)
                End Select
                ' The ORDER BY comes after the whole union, so it sorts the combined rows.
                strSQL.Append("Order by InvoiceMaster.InvoiceNo ")
            Case "IV100D"
                strTable = "IV100"
                Select Case mstrDBType
                    Case "0"
                        strSQL.Append(SQLString_Delivery2)
                        strSQL.Append("UNION ALL ")
                        strSQL.Append(SQLString_Purchase2)
                    Case "2"
                        strSQL.Append(SQLString_Purchase2)
                    Case "3"
                        strSQL.Append(SQLString_Delivery2)
                End Select
                strSQL.Append("Order by InvoiceMaster.InvoiceNo ")
        End Select

        sdaDataAdapter = New SqlClient.SqlDataAdapter(strSQL.ToString, strConnectionString)
        ' One parameter set serves every branch, because all four SQL builders use the same
        ' parameter names.
        AddSelectCommand_parm(sdaDataAdapter.SelectCommand)

        sdaDataAdapter.Fill(dsReturn, strTable)

        Return dsReturn

    End Function

    ''' <summary>
    ''' Header rows for DBType '3'. The customer's InvoiceNo and name are returned as UnifyNo and
    ''' CompanyName, so the columns line up with SQLString_Purchase for a union. The LEFT JOIN keeps
    ''' headers with no matching customer, except when a UnifyNo filter is set, because the
    ''' Customer.InvoiceNo comparison then removes them.
    ''' </summary>
    Private Function SQLString_Delivery() As String
        Dim strSQL As New StringBuilder

        strSQL.Append("SELECT InvoiceMaster.InvoiceBill,InvoiceMaster.DBType, InvoiceMaster.InvoiceNo, InvoiceMaster.InvoiceDate, Customer.InvoiceNo AS UnifyNo, Customer.CustomerName AS CompanyName, InvoiceMaster.TaxType,  ")
        strSQL.Append("InvoiceMaster.SumSaleAMT, InvoiceMaster.SumTax,InvoiceMaster.SumAMT ")
        strSQL.Append("FROM InvoiceMaster LEFT JOIN Customer ON InvoiceMaster.CustomerID = Customer.CustomerID ")
        strSQL.Append("WHERE  InvoiceMaster.DBType='3' ")
        strSQL.Append("And InvoiceMaster.InvoiceNo >=@BegInvNo And InvoiceMaster.InvoiceNo<=@EndInvNo ")
        If Not mstrUnifyNo = "" Then
            strSQL.Append("And Customer.InvoiceNo =@UnifyNo ")
        End If
        If Not mstrBegInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate>=@BegInvDate ")
        End If
        If Not mstrEndInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate<=@EndInvDate ")
        End If
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Mirror of SQLString_Delivery for DBType '2', taking UnifyNo and CompanyName from Supplier.
    ''' </summary>
    Private Function SQLString_Purchase() As String
        Dim strSQL As New StringBuilder

        strSQL.Append("SELECT InvoiceMaster.InvoiceBill,InvoiceMaster.DBType, InvoiceMaster.InvoiceNo,InvoiceMaster.InvoiceDate, Supplier.InvoiceNo AS UnifyNo,  ")
        strSQL.Append("Supplier.SupplierName AS CompanyName, InvoiceMaster.TaxType, InvoiceMaster.SumSaleAMT, InvoiceMaster.SumTax, InvoiceMaster.SumAMT ")
        strSQL.Append("FROM InvoiceMaster LEFT JOIN Supplier ON InvoiceMaster.SupplierID = Supplier.SupplierID ")
        strSQL.Append("WHERE  InvoiceMaster.DBType='2' ")
        strSQL.Append("And InvoiceMaster.InvoiceNo >=@BegInvNo And InvoiceMaster.InvoiceNo<=@EndInvNo ")
        If Not mstrUnifyNo = "" Then
            strSQL.Append("And Supplier.InvoiceNo = @UnifyNo ")
        End If
        If Not mstrBegInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate>=@BegInvDate ")
        End If
        If Not mstrEndInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate<=@EndInvDate ")
        End If
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Adds line-item and product columns by inner-joining InvoiceDetail and Product. A header
    ''' therefore yields one row per line, and a header with no lines is left out.
    ''' </summary>
    Private Function SQLString_Delivery2() As String
        Dim strSQL As New StringBuilder

        strSQL.Append("SELECT InvoiceMaster.InvoiceBill,InvoiceMaster.DBType, InvoiceMaster.InvoiceNo, ")
        strSQL.Append("InvoiceMaster.InvoiceDate, Customer.InvoiceNo AS UnifyNo, ")
        strSQL.Append("Customer.CustomerName AS CompanyName, InvoiceMaster.TaxType, ")
        strSQL.Append("InvoiceMaster.SumSaleAMT, InvoiceMaster.SumTax, ")
        strSQL.Append("InvoiceMaster.SumAMT, InvoiceDetail.ProductID, ")
        strSQL.Append("Product.ProductName, InvoiceDetail.QTY, InvoiceDetail.Unit, ")
        strSQL.Append("InvoiceDetail.Price, InvoiceDetail.SaleAMT ")
        strSQL.Append("FROM InvoiceMaster LEFT JOIN Customer ON InvoiceMaster.CustomerID = Customer.CustomerID INNER JOIN ")
        strSQL.Append("InvoiceDetail ON InvoiceMaster.InvoiceBill = InvoiceDetail.InvoiceBill INNER JOIN Product ON InvoiceDetail.ProductID = Product.ProductID ")
        strSQL.Append("WHERE  InvoiceMaster.DBType='3' ")
        strSQL.Append("And InvoiceMaster.InvoiceNo >=@BegInvNo And InvoiceMaster.InvoiceNo<=@EndInvNo ")
        If Not mstrUnifyNo = "" Then
            strSQL.Append("And Customer.InvoiceNo =@UnifyNo ")
        End If
        If Not mstrBegInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate>=@BegInvDate ")
        End If
        If Not mstrEndInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate<=@EndInvDate ")
        End If
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Supplier-side counterpart of SQLString_Delivery2, for DBType '2'.
    ''' </summary>
    Private Function SQLString_Purchase2() As String
        Dim strSQL As New StringBuilder

        strSQL.Append("SELECT InvoiceMaster.InvoiceBill,InvoiceMaster.DBType, InvoiceMaster.InvoiceNo, ")
        strSQL.Append("InvoiceMaster.InvoiceDate, Supplier.InvoiceNo AS UnifyNo, ")
        strSQL.Append("Supplier.SupplierName AS CompanyName, InvoiceMaster.TaxType, ")
        strSQL.Append("InvoiceMaster.SumSaleAMT, InvoiceMaster.SumTax, ")
        strSQL.Append("InvoiceMaster.SumAMT, InvoiceDetail.ProductID, ")
        strSQL.Append("Product.ProductName, InvoiceDetail.QTY, InvoiceDetail.Unit, ")
        strSQL.Append("InvoiceDetail.Price, InvoiceDetail.SaleAMT ")
        strSQL.Append("FROM InvoiceMaster LEFT JOIN Supplier ON InvoiceMaster.SupplierID = Supplier.SupplierID INNER JOIN ")
        strSQL.Append("InvoiceDetail ON InvoiceMaster.InvoiceBill = InvoiceDetail.InvoiceBill INNER JOIN Product ON InvoiceDetail.ProductID = Product.ProductID ")
        strSQL.Append("WHERE  InvoiceMaster.DBType='2' ")
        strSQL.Append("And InvoiceMaster.InvoiceNo >=@BegInvNo And InvoiceMaster.InvoiceNo<=@EndInvNo ")
        If Not mstrUnifyNo = "" Then
            strSQL.Append("And Supplier.InvoiceNo = @UnifyNo ")
        End If
        If Not mstrBegInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate>=@BegInvDate ")
        End If
        If Not mstrEndInvDate = "" Then
            strSQL.Append("And InvoiceMaster.InvoiceDate<=@EndInvDate ")
        End If
        Return strSQL.ToString

    End Function
#End Region

    '新增時, 取發票前三碼, 並取出該前三碼的最大值加一, 作為此筆資料之發票
    Public Function AddInvoiceBill(ByVal strCriterial As String) As String
        ' The prefix comes from the argument. An empty argument uses today's date and a date
        ' string is converted, both through Utility.AutoDateToString. Any other text is used as
        ' given. The default result is the prefix with "01" appended. When a matching InvoiceBill
        ' exists, the largest one goes through AutoIncreseNo. For example, prefix "X12" gives
        ' LEFT(InvoiceBill,3) = 'X12', and the result is "X1201" when no row matches.
        Dim sqlSelectCmd As SqlClient.SqlCommand
        Dim sqlSelectConn As SqlClient.SqlConnection
        Dim intLen As Integer
        Dim strNewInvoiceBill As String = ""

        Dim clsUtility As New Utility
        '若未傳入起值, 以當年月為起值
        If strCriterial = "" Then
            strCriterial = clsUtility.AutoDateToString(Today)
        ElseIf IsDate(strCriterial) Then
            strCriterial = clsUtility.AutoDateToString(CType(strCriterial, Date))
        End If
        strNewInvoiceBill = strCriterial & "01"
        intLen = Len(strCriterial)

        Try
            Dim dtrMaxNo As SqlClient.SqlDataReader

            sqlSelectConn = New SqlClient.SqlConnection(ConnectionString)
            sqlSelectConn.Open()


            Dim strSQL As String = ""
            strSQL = strSQL & "SELECT Max(InvoiceBill) As MaxID FROM InvoiceMaster "
            ' The prefix length is written into the SQL text, while the prefix itself is sent as a
            ' parameter of that same length.
            If strCriterial <> "" Then
                strSQL = strSQL & "WHERE LEFT(InvoiceBill," & intLen.ToString & ") = @Criterial "
            End If
            sqlSelectCmd = New SqlClient.SqlCommand(strSQL, sqlSelectConn)
            If strCriterial <> "" Then
                sqlSelectCmd.Parameters.Add("@Criterial", SqlDbType.VarChar, intLen).Value = strCriterial
            End If
            dtrMaxNo = sqlSelectCmd.ExecuteReader(CommandBehavior.SingleRow)
            If dtrMaxNo.Read Then
                If Not (TypeOf dtrMaxNo.Item("MaxID") Is DBNull) Then
                    strNewInvoiceBill = dtrMaxNo.GetString(0)
                    Dim clsNoUtility As New Utility
                    strNewInvoiceBill = clsNoUtility.AutoIncreseNo(strNewInvoiceBill)
                End If
            End If
            dtrMaxNo.Close()

            sqlSelectConn.Close()
        Catch ex As Exception
            ' The exception is caught and dropped, so a failed query returns the default prefix
            ' plus "01".
            Dim strEx As String = ex.Message
        End Try

        Return strNewInvoiceBill
    End Function
    '2003/07/22 增加之 Function

    '取得該發票檔中的 MaxInvoiceNo...
    Public Function MaxInvoiceNo(ByVal strCriterial As String) As String
        ' Returns the value AutoIncreseNo derives from the largest InvoiceNo that starts with the
        ' given prefix. If no row matches, or the query fails, a non-empty prefix is run through
        ' Utility.FullString with length 10 and returned. An empty prefix then gives an empty
        ' result.
        Dim clsUtility As New Utility
        Dim sqlSelectConn As New SqlClient.SqlConnection(ConnectionString)
        Dim sqlSelectCmd As SqlClient.SqlCommand
        Dim strSQL As New StringBuilder
        Dim dtrMaxNo As SqlClient.SqlDataReader

        Dim strNewInvoiceNo As String = ""

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("SELECT MAX(InvoiceNo) AS MaxID  From InvoiceMaster  ")

        ' The prefix is trimmed first, so a prefix of only spaces adds no WHERE clause and takes
        ' the maximum over every invoice.
        strCriterial = strCriterial.Trim
        If Not strCriterial = "" Then
            strSQL.Append("WHERE LEFT(InvoiceNo," & strCriterial.Length.ToString & ")=@Criterial")
        End If

        Try
            sqlSelectConn.Open()

            sqlSelectCmd = New SqlClient.SqlCommand(strSQL.ToString, sqlSelectConn)
            If Not strCriterial = "" Then
                sqlSelectCmd.Parameters.Add("@Criterial", SqlDbType.VarChar, strCriterial.Length).Value = strCriterial
            End If
            dtrMaxNo = sqlSelectCmd.ExecuteReader(CommandBehavior.SingleRow)
            If dtrMaxNo.Read Then
                If Not (TypeOf dtrMaxNo.Item("MaxID") Is DBNull) Then
                    strNewInvoiceNo = CStr(dtrMaxNo.Item("MaxID")).Trim
                    strNewInvoiceNo = clsUtility.AutoIncreseNo(strNewInvoiceNo)
                End If
            End If
            dtrMaxNo.Close()

            sqlSelectConn.Close()
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
        Catch ex As Exception
            SetErrorMsg(ex.Message)
        End Try
        If strNewInvoiceNo = "" Then
            If Not strCriterial = "" Then
                strNewInvoiceNo = strCriterial
                strNewInvoiceNo = clsUtility.FullString(strNewInvoiceNo, 10)
            End If
        End If
        Return strNewInvoiceNo
    End Function



    ''' <summary>
    ''' Wraps Utility.AutoIncreseNo for callers that already hold a number.
    ''' </summary>
    Public Function AddInvoiceNo(ByVal currNo As String) As String
        Dim clsUtility As New Utility
        Return clsUtility.AutoIncreseNo(currNo)
    End Function

    ''' <summary>
    ''' Runs the stored procedure sp_INVCheckInvoiceNo and returns True when it yields 0. If it
    ''' returns no row, ExecuteScalar gives Nothing, which CType turns into 0, so that case is True
    ''' as well. Nothing here catches errors, so they reach the caller.
    ''' </summary>
    Public Function CheckInvoiceNo(ByVal CurrentID As String) As Boolean
        Dim sqlCheckConn As New SqlClient.SqlConnection(ConnectionString)
        Dim sqlCheckCmd As New SqlClient.SqlCommand("sp_INVCheckInvoiceNo", sqlCheckConn)
        Dim intNo As Integer

        sqlCheckConn.Open()

        sqlCheckCmd.CommandType = CommandType.StoredProcedure
        sqlCheckCmd.Parameters.Add("@InvoiceNo", SqlDbType.VarChar, 10)
        sqlCheckCmd.Parameters.Item("@InvoiceNo").Value = CurrentID
        intNo = CType(sqlCheckCmd.ExecuteScalar, Integer)

        sqlCheckConn.Close()

        Return intNo = 0
    End Function

    '   <<Overrides Methods>>
    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        ' Adding goes through UpdateDataSet. Any exception that escapes it becomes False.
        Try
            Return UpdateDataSet(inDS)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the detail table before the master table, so line deletions reach the database before
    ''' the headers they belong to. Each table is updated whole, so any pending inserts or edits in
    ''' it are written as well.
    ''' </summary>
    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            If Not inDS.Tables(DetailTableName).GetChanges() Is Nothing Then
                sdaInvoiceDetail.Update(inDS, DetailTableName)
            End If
            If Not inDS.Tables(MasterTableName).GetChanges() Is Nothing Then
                sdaInvoiceMaster.Update(inDS, MasterTableName)
            End If
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sends only modified rows, master first and then detail. GetChanges returns a copy, so the
    ''' adapter accepts changes on that copy and the rows in inDS keep their Modified state.
    ''' </summary>
    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Dim changes As DataTable
        Try
            changes = inDS.Tables(MasterTableName).GetChanges(DataRowState.Modified)
            If Not changes Is Nothing Then
                sdaInvoiceMaster.Update(changes)
            End If
            changes = inDS.Tables(DetailTableName).GetChanges(DataRowState.Modified)
            If Not changes Is Nothing Then
                sdaInvoiceDetail.Update(changes)
            End If
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes only the master table and returns True only when at least one row was affected. A
    ''' dataset without that table, or with no pending changes, gives False.
    ''' </summary>
    Public Function UpdateMaster(ByRef inDS As DataSet) As Boolean

        Dim cntUpdateRow As Integer
        Try

            Dim tblMaster As DataTable
            tblMaster = inDS.Tables(MasterTableName)
            If Not tblMaster Is Nothing Then
                cntUpdateRow = sdaInvoiceMaster.Update(tblMaster)
            End If

            Return cntUpdateRow > 0
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try

    End Function

    '   <<Overrides Methods>>
    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean

        ' Returning Nothing from a Boolean function yields False.
        If inDS Is Nothing Then Return Nothing

        Try
            ' CreateDataSet runs here only to build the adapters and their write commands. It
            ' queries with the current filter fields, and its returned dataset is discarded.
            If sdaInvoiceMaster Is Nothing Or sdaInvoiceDetail Is Nothing Then
                CreateDataSet()
            End If
            ' The master table is written before the detail table, so new headers exist before
            ' their new lines are inserted.
            If Not inDS.Tables(MasterTableName).GetChanges() Is Nothing Then
                sdaInvoiceMaster.Update(inDS, MasterTableName)
            End If
            If Not inDS.Tables(DetailTableName).GetChanges() Is Nothing Then
                sdaInvoiceDetail.Update(inDS, DetailTableName)
            End If

            Return True
        Catch ex As SqlException
            SetErrorMsg(ex.Message, ex.Number)
            Return False
        Catch ex As Exception
            SetErrorMsg(ex.Message)
            Return False
        End Try
    End Function
End Class
