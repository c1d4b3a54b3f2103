' Builds opening balances as of the end date on one shared connection. CreateDataset opens cnn,
' loads final stock into dsAccounting, reads the opening sale amount, runs the delete procedures,
' and loads supplier prepaid and customer advance rows as AccountType selects. It then writes a
' beginning purchase master with one detail per stock row and refreshes payment and receive
' balances. Last, it inserts a record for each loaded prepaid and advance row. The stock and
' sale-amount reads run before any delete procedure, and the insert steps read tables filled by
' earlier steps.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports SBPDAL

Public Class CSAccounting
    Inherits DataObject

    '---Private Member---
    Dim objUti As New Utility
    ''' <summary>
    ''' Opened by CreateDataset and closed at its end; the ExecuteNonQuery calls in every private
    ''' step need it already open.
    ''' </summary>
    Dim cnn As New SqlClient.SqlConnection(ConnectionString)
    ''' <summary>
    ''' Carries the FinalStock, Prepaid and Advance tables from the load steps to the insert steps
    ''' of CreateDataset.
    ''' </summary>
    Dim dsAccounting As New DataSet
    Dim mstrEndDate As String = "2070/12/31"
    ''' <summary>
    ''' Picks the delete procedure suffix and which of the prepaid and advance tables are loaded.
    ''' </summary>
    Dim mstrAccountType As String = "1"
    ''' <summary>
    ''' Names the cost column that is read; AvgCostType switches it between MAvgCost and YAvgCost.
    ''' </summary>
    Dim mstrAvgCost As String = "MAvgCost"

    'Table
    Const TableFinal As String = "FinalStock"
    Const TablePrepaid As String = "Prepaid"
    Const TableAdvance As String = "Advance"

    '---Public Property---
    Property EndDate() As String
        Get
            Return mstrEndDate
        End Get
        Set(ByVal Value As String)
            ' An unparseable date falls back to the default, so the CDate calls that build IDs
            ' from the year get a valid date.
            If Not IsDate(Value) Then
                mstrEndDate = "2070/12/31"
            Else
                mstrEndDate = Value
            End If
        End Set
    End Property
    WriteOnly Property AccountType() As String
        Set(ByVal Value As String)
            mstrAccountType = Value
        End Set
    End Property
    WriteOnly Property AvgCostType() As String
        Set(ByVal Value As String)
            ' Only "0" and "1" change the column; any other value keeps the current one.
            Select Case Value
                Case "0"
                    mstrAvgCost = "MAvgCost"
                Case "1"
                    mstrAvgCost = "YAvgCost"
            End Select
        End Set
    End Property

    '---Public Method---
    Public Function CreateDataset() As String
        Dim ErrMsg As String = ""

        cnn.Open()
        FinalStock()
        Dim SalesAMT As Decimal = GetBeginSaleAMT()
        ' The procedure name is built from the type, so AccountType "2" runs sp_AccountingDelete2.
        Dim sp As String = "sp_AccountingDelete" & mstrAccountType
        DeleteBill(sp)
        ' Type 1 loads both tables, 2 only advances and 3 only prepaids. Any other value loads
        ' neither, and the checks below then skip the matching insert because an unloaded table is
        ' Nothing.
        Select Case mstrAccountType
            Case "1"
                SupPrepaid()
                CusAdvance()
            Case "2"
                CusAdvance()
            Case "3"
                SupPrepaid()
        End Select
        DeleteBill("sp_AccountingDeletePRMaster")
        ' Only this step's errors come back as the message. GetBeginSaleAMT swallows its own
        ' errors, and errors from the other steps are thrown to the caller.
        ErrMsg = AddNewBegin(SalesAMT)

        UpdatePaymentTotalBalance()
        UpdateReceiveTotalBalance()

        If Not dsAccounting.Tables(TablePrepaid) Is Nothing Then
            AddNewPrepaid()
        End If
        If Not dsAccounting.Tables(TableAdvance) Is Nothing Then
            AddNewAdvance()
        End If

        cnn.Close()
        Return ErrMsg
    End Function
    ''' <summary>
    ''' The rows filled here become the beginning purchase details in AddNewBegin.
    ''' </summary>
    Private Sub FinalStock()
        Dim cmd As New SqlCommand("sp_AccountingFinalStock", cnn)
        Dim da As New SqlClient.SqlDataAdapter(cmd)

        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@AccountType", SqlDbType.VarChar, 1).Value = mstrAccountType
        da.Fill(dsAccounting, TableFinal)
    End Sub
    Private Sub SupPrepaid()
        Dim cmd As New SqlCommand("sp_AccountingPay", cnn)
        Dim da As New SqlClient.SqlDataAdapter(cmd)

        cmd.CommandType = CommandType.StoredProcedure
        da.Fill(dsAccounting, TablePrepaid)
    End Sub
    Private Sub CusAdvance()
        Dim cmd As New SqlCommand("sp_AccountingReceive", cnn)
        Dim da As New SqlClient.SqlDataAdapter(cmd)

        cmd.CommandType = CommandType.StoredProcedure
        da.Fill(dsAccounting, TableAdvance)
    End Sub
    ''' <summary>
    ''' Runs the named procedure with no parameters on the open connection.
    ''' </summary>
    Private Sub DeleteBill(ByVal spName As String)
        Dim cmd As New SqlCommand(spName, cnn)

        cmd.CommandType = CommandType.StoredProcedure
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Copies each detail balance into its payment's total: each row from
    ''' sp_AccountingSelectPayDetail gives one sp_AccountingUpdatePay call with that row's PaymentID
    ''' and DetailBalance.
    ''' </summary>
    Private Sub UpdatePaymentTotalBalance()
        Dim cmd As New SqlCommand("sp_AccountingUpdatePay", cnn)
        Dim cmdSelect As New SqlCommand("sp_AccountingSelectPayDetail", cnn)
        Dim da As New SqlClient.SqlDataAdapter(cmdSelect)
        Dim ds As New DataSet
        Dim dv As DataView
        Dim i As Integer
        Dim PaymentID As String = ""
        Dim DetailBalance As Decimal = 0

        cmd.CommandType = CommandType.StoredProcedure
        cmdSelect.CommandType = CommandType.StoredProcedure
        ' An exception ends the loop and reaches the caller. Updates that already ran stay in
        ' place.
        Try
            da.Fill(ds)
            If ds.Tables(0) Is Nothing Then
                Exit Sub
            End If
            dv = ds.Tables(0).DefaultView
            For i = 0 To dv.Count - 1
                PaymentID = dv(i)("PaymentID")
                DetailBalance = dv(i)("DetailBalance")
                ' The command is reused for every row, so the previous row's parameters are
                ' cleared first.
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@PaymentID", PaymentID)
                cmd.Parameters.Add("@TotalBalance", DetailBalance)
                cmd.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Works like UpdatePaymentTotalBalance but for receipts keyed by ReceiveID; an exception ends
    ''' the loop and reaches the caller, and earlier updates remain.
    ''' </summary>
    Private Sub UpdateReceiveTotalBalance()
        Dim cmd As New SqlCommand("sp_AccountingUpdateReceive", cnn)
        Dim cmdSelect As New SqlCommand("sp_AccountingSelectRecDetail", cnn)
        Dim da As New SqlClient.SqlDataAdapter(cmdSelect)
        Dim ds As New DataSet
        Dim dv As DataView
        Dim ReceiveID As String = ""
        Dim DetailBalance As Decimal = 0
        Dim i As Integer

        cmd.CommandType = CommandType.StoredProcedure
        cmdSelect.CommandType = CommandType.StoredProcedure
        Try
            da.Fill(ds)
            If ds.Tables(0) Is Nothing Then
                Exit Sub
            End If
            dv = ds.Tables(0).DefaultView
            For i = 0 To dv.Count - 1
                ReceiveID = dv(i)("ReceiveID")
                DetailBalance = dv(i)("DetailBalance")
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@ReceiveID", ReceiveID)
                cmd.Parameters.Add("@TotalBalance", DetailBalance)
                cmd.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The purchase ID is the end date's year plus "BG", passed through
    ''' PurchaseOrder.AddPurchaseID. The master carries the sale amount as both SubTotal and Amount
    ''' with zero tax. Details are written only when the master insert reports at least one affected
    ''' row.
    ''' </summary>
    Private Function AddNewBegin(ByVal SaleAMT As Decimal) As String
        Dim ErrMsg As String = ""
        Dim po As New PurchaseOrder
        Dim PurchaseID As String = ""
        Dim ProductID As String = ""
        Dim Unit As String = ""
        Dim PurchaseAMT As Decimal = 0
        Dim BeginDate As String = mstrEndDate
        Dim Tax As Decimal = 0, SubTotal As Decimal = 0
        Dim PurchaseQTY As Decimal = 0, PurchaseUnitPrice As Decimal = 0
        Dim SEQ As Integer

        PurchaseID = Year(CDate(mstrEndDate)) & "BG"
        PurchaseID = po.AddPurchaseID(PurchaseID)
        Dim ModAvgCost As Decimal = 0, YAvgCost As Decimal = 0, UserNo As String = SecUser.GetUserName()
        SubTotal = SaleAMT
        Dim ret As Boolean
        With New SqlCommand("sp_AccountingAddNewMaster", cnn)
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add("@ID", PurchaseID)
            .Parameters.Add("@Date", BeginDate)
            .Parameters.Add("@SubTotal", SaleAMT)
            .Parameters.Add("@ValueAddTax", Tax)
            .Parameters.Add("@Amount", SubTotal)
            .Parameters.Add("@UserNo", UserNo)
            Try
                ret = False
                If .ExecuteNonQuery() >= 1 Then
                    Dim dv As DataView = dsAccounting.Tables(TableFinal).DefaultView
                    For i As Integer = 0 To dv.Count - 1
                        ' The same command object is switched to the detail procedure and keeps
                        ' that text for the rest of the loop.
                        .CommandText = "sp_AccountingAddNewDetail"
                        ProductID = dv(i)("ProductID").ToString()
                        Unit = dv(i)("Unit").ToString()
                        PurchaseQTY = dv(i)("QTY")
                        ' The selected cost column becomes the line amount, while both cost
                        ' columns are still stored on the detail.
                        If mstrAvgCost = "MAvgCost" Then
                            PurchaseAMT = dv(i)("MAvgCost")
                        Else
                            PurchaseAMT = dv(i)("YAvgCost")
                        End If
                        ' The unit price is amount divided by quantity, passed to RoundValue with
                        ' 2, so amount 100 and quantity 4 give 25; zero quantity gives price 0 and
                        ' avoids dividing by zero.
                        If PurchaseQTY <> 0 Then
                            PurchaseUnitPrice = objUti.RoundValue(PurchaseAMT / PurchaseQTY, 2)
                        Else
                            PurchaseUnitPrice = 0
                        End If
                        ModAvgCost = dv(i)("MAvgCost")
                        YAvgCost = dv(i)("YAvgCost")
                        ret = False
                        ' The detail insert repeats until the procedure reports at least one
                        ' affected row; SEQ is the 1-based position of the stock row.
                        Do Until ret
                            SEQ = i + 1
                            .Parameters.Clear()
                            .Parameters.Add("@PurchaseID", PurchaseID)
                            .Parameters.Add("@SEQ", SEQ)
                            .Parameters.Add("@ProductID", ProductID)
                            .Parameters.Add("@PurchaseQuantity", PurchaseQTY)
                            .Parameters.Add("@Unit", Unit)
                            .Parameters.Add("@PurchaseUnitPrice", PurchaseUnitPrice)
                            .Parameters.Add("@PurchaseAmount", PurchaseAMT)
                            .Parameters.Add("@UserNo", UserNo)
                            .Parameters.Add("@ModUser", UserNo)
                            .Parameters.Add("@MAvgCost", ModAvgCost)
                            .Parameters.Add("@YAvgCost", YAvgCost)
                            ret = (.ExecuteNonQuery() >= 1) 'sp回傳值,若等於1則代表新增資料庫成功
                        Loop
                    Next
                End If
            Catch SqlExp As SqlException
                ' Errors become the returned message; the master and any details written before
                ' the error stay in place.
                ErrMsg = SqlExp.Message
            Catch ex As Exception
                ErrMsg = ex.Message
            Finally
            End Try
        End With
        Return ErrMsg
    End Function
    ''' <summary>
    ''' Reads the first row's column named by mstrAvgCost; no rows, a non-numeric value such as
    ''' DBNull, or any exception yields 0.
    ''' </summary>
    Private Function GetBeginSaleAMT() As Decimal
        Dim Result As Decimal = 0
        Dim cmd As New SqlCommand("sp_AccountingFinalSaleAMT", cnn)
        With cmd
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim ds As New DataSet
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add("@AccountType", mstrAccountType)
            Try
                da.Fill(ds)
                If ds.Tables(0).Rows.Count > 0 Then
                    Result = IIf(IsNumeric(ds.Tables(0).Rows(0)(mstrAvgCost)), ds.Tables(0).Rows(0)(mstrAvgCost), 0)
                End If
            Catch ex As Exception

            End Try
        End With
        Return Result
    End Function
    ''' <summary>
    ''' Writes one prepaid payment per Prepaid row. PaymentID is the end date's year, then "BG0",
    ''' then the 1-based row number, so the third row ends in "BG03" and the tenth in "BG010".
    ''' PayAmount equals the row's prepaid amount.
    ''' </summary>
    Private Sub AddNewPrepaid()
        Dim dv As DataView = dsAccounting.Tables(TablePrepaid).DefaultView
        With New SqlCommand("sp_AccountingAddNewPrepaid", cnn)
            Dim boolRet As Boolean = False
            Dim PayID As String = ""
            Dim PayDate As String = mstrEndDate
            Dim SupplierID As String = ""
            Dim Prepaid As Decimal = 0, PayAmt As Decimal = 0

            .CommandType = CommandType.StoredProcedure
            For i As Integer = 0 To dv.Count - 1
                PayID = Year(CDate(mstrEndDate)) & "BG0" & (i + 1).ToString
                Do
                    boolRet = False
                    ' Row values are read again on each repeat, so every attempt sends the same
                    ' values.
                    SupplierID = dv(i)("SupplierID")
                    Prepaid = dv(i)("Prepaid")
                    PayAmt = Prepaid
                    With .Parameters
                        .Clear()
                        .Add("@PaymentID", PayID)
                        .Add("@PayDate", PayDate)
                        .Add("@SupplierID", SupplierID)
                        .Add("@Prepaid", Prepaid)
                        .Add("@PayAmount", PayAmt)
                    End With
                    Try
                        ' Repeats the insert until the procedure reports at least one affected
                        ' row; an error reaches the caller.
                        boolRet = (.ExecuteNonQuery >= 1)
                    Catch ex As Exception
                        Throw
                    End Try
                Loop Until boolRet
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Writes one advance receipt per Advance row, with the same ID scheme as AddNewPrepaid and
    ''' ReceiveAmount equal to the advance.
    ''' </summary>
    Private Sub AddNewAdvance()
        Dim dv As DataView = dsAccounting.Tables(TableAdvance).DefaultView
        With New SqlCommand("sp_AccountingAddNewAdvance", cnn)
            Dim boolRet As Boolean = False
            Dim ReceiveID As String = ""
            Dim ReceiveDate As String = mstrEndDate
            Dim CustomerID As String = ""
            Dim Advance As Decimal = 0, ReceiveAmount As Decimal = 0

            .CommandType = CommandType.StoredProcedure
            For i As Integer = 0 To dv.Count - 1
                ReceiveID = Year(CDate(mstrEndDate)) & "BG0" & (i + 1).ToString
                Do
                    boolRet = False
                    CustomerID = dv(i)("CustomerID")
                    Advance = dv(i)("Advance")
                    ReceiveAmount = Advance
                    With .Parameters
                        .Clear()
                        .Add("@ReceiveID", ReceiveID)
                        .Add("@ReceiveDate", ReceiveDate)
                        .Add("@CustomerID", CustomerID)
                        .Add("@Advance", Advance)
                        .Add("@ReceiveAmount", ReceiveAmount)
                    End With
                    Try
                        ' Repeats the insert until the procedure reports at least one affected
                        ' row; an error reaches the caller.
                        boolRet = (.ExecuteNonQuery >= 1)
                    Catch ex As Exception
                        Throw
                    End Try
                Loop Until boolRet
            Next i
        End With
    End Sub
End Class
