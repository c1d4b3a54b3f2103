' Reads, numbers and saves rows of the Customer table for the SBPDAL data layer. CreateDataSet
' builds a filtered SELECT from whatever criteria the write-only properties were given, fills a
' dsCustomer dataset, and then calls SetSqlCommand to attach INSERT, DELETE and UPDATE commands to
' the same adapter. The add, delete and modify overrides all send the caller's dataset back
' through that adapter in UpdateDataSet, which builds the adapter on demand if CreateDataSet has
' not run yet. AddCustomerID proposes the next customer ID, and the two Check functions ask stored
' procedures whether an ID or unify number is already in use.
Imports SBPDAL
Imports System.Data.SqlClient
Imports System.Text


Public Class Customer
    Inherits DALBase

    ''' <summary>
    ''' Built in CreateDataSet and reused by UpdateDataSet, so the update commands always belong to
    ''' the adapter that last ran the select.
    ''' </summary>
    Private sdaCustomer As SqlDataAdapter
    Private mStrBegID As String = ""
    ''' <summary>
    ''' Together with the empty begin value, this default makes the ID range cover every customer
    ''' when neither bound is set.
    ''' </summary>
    Private mStrEndID As String = Chr(255)
    Private mStrUnifyNo As String = ""
    Private mStrCustomerAttribName As String = ""
    Private mStrCustomerAddress As String = ""
    Private mStrContactPhone1 As String = ""
    Private mStrContactPhone2 As String = ""
    ''' <summary>
    ''' Empty date strings mean no delivery-date filter; CreateDataSet adds the date clause only for
    ''' a non-empty value.
    ''' </summary>
    Private mStrBegDelDate As String = ""
    Private mStrEndDelDate As String = ""

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mStrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Appending Chr(255) lets an end value act as a prefix bound, so for example an end of
            ' "C05" still admits IDs such as "C0512" under ordinary string ordering.
            mStrEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property UnifyNo() As String
        Set(ByVal Value As String)
            mStrUnifyNo = Value
        End Set
    End Property
    Public WriteOnly Property ContactPhone1() As String
        Set(ByVal Value As String)
            mStrContactPhone1 = Value
        End Set
    End Property
    Public WriteOnly Property ContactPhone2() As String
        Set(ByVal Value As String)
            mStrContactPhone2 = Value
        End Set
    End Property

    Public WriteOnly Property BegDelDate() As String
        Set(ByVal Value As String)
            mStrBegDelDate = Value
        End Set
    End Property

    Public WriteOnly Property EndDelDate() As String
        Set(ByVal Value As String)
            mStrEndDelDate = Value
        End Set
    End Property
    Public WriteOnly Property CustomerAttribName() As String
        Set(ByVal Value As String)
            mStrCustomerAttribName = Value
        End Set
    End Property
    Public WriteOnly Property CustomerAddress() As String
        Set(ByVal Value As String)
            mStrCustomerAddress = Value
        End Set
    End Property

    Public Overrides Function CreateDataSet() As System.Data.DataSet

        Dim dsCustomerData As New dsCustomer
        Dim strSelectCmd As New StringBuilder

        strSelectCmd.Remove(0, strSelectCmd.Length)
        ' Style 111 turns LastDeliveryDate into yyyy/mm/dd text, so that column comes back as a
        ' string rather than a date.
        strSelectCmd.Append("SELECT CustomerID, CustomerAttribName, CustomerName, InvoiceNo, Owner, RocID, ContactMan1, ContactMan2, ContactPhone1, ContactPhone2, Fax, Customer.SalesManID,SalesMan.ChineseName, CustomerAddress, DeliveryAddress, InvoiceAddress, PayDays, CreditLine, CreditBalance,CONVERT (varchar,Customer.LastDeliveryDate,111) AS LastDeliveryDate, Advance, Notes FROM Customer ")
        ' The outer join keeps customers whose SalesManID has no match, with ChineseName left
        ' null.
        strSelectCmd.Append("LEFT  OUTER JOIN SalesMan ON Customer.SalesManID = SalesMan.SalesManID ")
        strSelectCmd.Append("WHERE CustomerID>=@BegID " & _
            "And CustomerID<=@EndID ")

        ' Each optional filter is appended only when its value is non-empty, so unset criteria
        ' leave the query unrestricted on that column.
        If Me.mStrBegDelDate <> "" Then
            strSelectCmd.Append("AND LastDeliveryDate>=@BegDelDate ")
        End If

        If Me.mStrEndDelDate <> "" Then
            strSelectCmd.Append("AND LastDeliveryDate <=@EndDelDate ")
        End If

        If Me.mStrUnifyNo <> "" Then
            strSelectCmd.Append("AND InvoiceNo = @UnifyNo ")
        End If

        If Me.mStrCustomerAttribName <> "" Then
            strSelectCmd.Append("AND CustomerAttribName LIKE @CustomerAttribName ")
        End If

        If Me.mStrContactPhone1 <> "" Then
            strSelectCmd.Append("AND ContactPhone1 LIKE @ContactPhone1 ")
        End If

        If Me.mStrContactPhone2 <> "" Then
            strSelectCmd.Append("AND ContactPhone2 LIKE @ContactPhone2 ")
        End If

        If Me.mStrCustomerAddress <> "" Then
            strSelectCmd.Append("AND CustomerAddress LIKE @CustomerAddress ")
        End If

        strSelectCmd.Append("ORDER BY CustomerID;")

        ' Built from the connection string, the adapter opens and closes its own connection for
        ' Fill.
        Me.sdaCustomer = New SqlDataAdapter(strSelectCmd.ToString, Me.ConnectionString)



        With Me.sdaCustomer.SelectCommand

            ' Every parameter is declared whether or not its clause was appended, so the command
            ' always carries the same parameter set.
            .Parameters.Add("@BegID", SqlDbType.VarChar, 8)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 8)
            .Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
            .Parameters.Add("@CustomerAttribName", SqlDbType.NVarChar, 12)
            .Parameters.Add("@ContactPhone1", SqlDbType.VarChar, 20)
            .Parameters.Add("@ContactPhone2", SqlDbType.VarChar, 20)
            .Parameters.Add("@CustomerAddress", SqlDbType.VarChar, 50)
            .Parameters.Add("@BegDelDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndDelDate", SqlDbType.DateTime, 10)

            .Parameters("@BegID").Value = Me.mStrBegID
            .Parameters("@EndID").Value = Me.mStrEndID
            .Parameters("@UnifyNo").Value = Me.mStrUnifyNo
            ' Wrapping in % makes these LIKE filters match anywhere in the column; when the value
            ' is empty the parameter is "%%", but no clause uses it then.
            .Parameters("@CustomerAttribName").Value = "%" & Me.mStrCustomerAttribName & "%"
            .Parameters("@ContactPhone1").Value = "%" & Me.mStrContactPhone1 & "%"
            .Parameters("@ContactPhone2").Value = "%" & Me.mStrContactPhone2 & "%"
            .Parameters("@CustomerAddress").Value = "%" & Me.mStrCustomerAddress & "%"
            ' An empty date becomes DBNull, which only happens when the matching date clause was
            ' left out of the SQL.
            .Parameters("@BegDelDate").Value = IIf(Me.mStrBegDelDate = "", System.DBNull.Value, Me.mStrBegDelDate)
            .Parameters("@EndDelDate").Value = IIf(Me.mStrEndDelDate = "", System.DBNull.Value, Me.mStrEndDelDate)

        End With

        Me.sdaCustomer.Fill(dsCustomerData, "Customer") '把資料放到資料集裡

        ' Must run after the adapter is created here, because it attaches the insert, delete and
        ' update commands to this adapter.
        SetSqlCommand()

        Return dsCustomerData

    End Function
    ''' <summary>
    ''' Builds the write commands for sdaCustomer. Each command is bound to a connection that is
    ''' opened here and closed again at the end, which leaves the adapter to open it itself when
    ''' Update runs.
    ''' </summary>
    Private Sub SetSqlCommand()

        Dim InsCmd, DelCmd, UpdCmd As SqlCommand
        Dim Param As SqlParameter
        Dim InsCmdStr As New StringBuilder
        Dim objConn As New SqlConnection(Me.ConnectionString)

        objConn.Open()

        ' 設定新增資料的功能
        InsCmdStr.Remove(0, InsCmdStr.Length)
        InsCmdStr.Append("INSERT INTO Customer(CustomerID, CustomerAttribName, CustomerName, InvoiceNo, Owner, RocID, ContactMan1, ContactMan2, ContactPhone1, ContactPhone2, Fax, SalesManID, CustomerAddress, DeliveryAddress, InvoiceAddress, PayDays, CreditLine, CreditBalance, LastDeliveryDate, Advance,Notes) ")
        InsCmdStr.Append("VALUES (@CustomerID, @CustomerAttribName, @CustomerName, @InvoiceNo, @Owner, @RocID, @ContactMan1, @ContactMan2, @ContactPhone1, @ContactPhone2, @Fax, @SalesManID, @CustomerAddress, @DeliveryAddress, @InvoiceAddress, @PayDays, @CreditLine, @CreditBalance, @LastDeliveryDate, @Advance,@Notes )")

        ' INSERT and UPDATE share the column-bound parameter list from SetCmd, so a column added
        ' to one must also be added to SetCmd and to the other statement.
        InsCmd = New SqlCommand(InsCmdStr.ToString, objConn)
        SetCmd(InsCmd)

        Me.sdaCustomer.InsertCommand = InsCmd

        ' 設定刪除資料的功能
        InsCmdStr.Remove(0, InsCmdStr.Length)
        ' The builder was just cleared so the UPDATE text appended below starts fresh rather than
        ' following the INSERT text.
        DelCmd = New SqlCommand("DELETE FROM Customer WHERE CustomerID = @CustomerID", objConn)
        ' Binding to the Original version makes a deleted row, which has no current values, still
        ' supply its key.
        Param = DelCmd.Parameters.Add("@CustomerID", SqlDbType.VarChar, 8, "CustomerID")
        Param.SourceVersion = DataRowVersion.Original
        Me.sdaCustomer.DeleteCommand = DelCmd

        ' 設定修改資料的功能
        InsCmdStr.Append("UPDATE Customer SET CustomerID = @CustomerID, CustomerAttribName = @CustomerAttribName, CustomerName = @CustomerName, InvoiceNo = @InvoiceNo, Owner = @Owner, RocID = @RocID, ContactMan1 = @ContactMan1, ContactMan2 = @ContactMan2, ContactPhone1 = @ContactPhone1, ContactPhone2 = @ContactPhone2, Fax = @Fax, SalesManID = @SalesManID, CustomerAddress = @CustomerAddress, DeliveryAddress = @DeliveryAddress, InvoiceAddress = @InvoiceAddress, PayDays = @PayDays, CreditLine = @CreditLine, CreditBalance = @CreditBalance, LastDeliveryDate = @LastDeliveryDate, Advance = @Advance,Notes = @Notes ")
        ' Because the SET list can change CustomerID itself, the row is found by @OldCustomerID,
        ' which reads the row's original key; an edited key still updates the right row.
        InsCmdStr.Append("WHERE (CustomerID = @OldCustomerID)")

        UpdCmd = New SqlCommand(InsCmdStr.ToString, objConn)
        SetCmd(UpdCmd)
        UpdCmd.Parameters.Add(New SqlParameter("@OldCustomerID", SqlDbType.VarChar, 8, System.Data.ParameterDirection.Input, _
            False, CType(0, Byte), CType(0, Byte), "CustomerID", System.Data.DataRowVersion.Original, Nothing))

        Param.SourceVersion = DataRowVersion.Original

        Me.sdaCustomer.UpdateCommand = UpdCmd


        objConn.Close()

    End Sub
    ''' <summary>
    ''' Adds one parameter per Customer column, each mapped by source column name so the adapter
    ''' fills it from the row being saved. The decimal columns use the long constructor to give
    ''' precision 3 for PayDays and 12 for CreditLine, CreditBalance and Advance, all with scale 0,
    ''' read from the Current row version.
    ''' </summary>
    Private Sub SetCmd(ByRef cmd As SqlCommand)

        cmd.Parameters.Add(New SqlParameter("@CustomerID", SqlDbType.VarChar, 8, "CustomerID"))
        cmd.Parameters.Add(New SqlParameter("@CustomerAttribName", SqlDbType.NVarChar, 10, "CustomerAttribName"))
        cmd.Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 60, "CustomerName"))
        cmd.Parameters.Add(New SqlParameter("@InvoiceNo", SqlDbType.VarChar, 8, "InvoiceNo"))
        cmd.Parameters.Add(New SqlParameter("@Owner", SqlDbType.VarChar, 8, "Owner"))
        cmd.Parameters.Add(New SqlParameter("@RocID", SqlDbType.VarChar, 10, "RocID"))
        cmd.Parameters.Add(New SqlParameter("@ContactMan1", SqlDbType.VarChar, 10, "ContactMan1"))
        cmd.Parameters.Add(New SqlParameter("@ContactMan2", SqlDbType.VarChar, 10, "ContactMan2"))
        cmd.Parameters.Add(New SqlParameter("@ContactPhone1", SqlDbType.VarChar, 20, "ContactPhone1"))
        cmd.Parameters.Add(New SqlParameter("@ContactPhone2", SqlDbType.VarChar, 20, "ContactPhone2"))
        cmd.Parameters.Add(New SqlParameter("@Fax", SqlDbType.VarChar, 20, "Fax"))
        cmd.Parameters.Add(New SqlParameter("@SalesManID", SqlDbType.VarChar, 4, "SalesManID"))
        cmd.Parameters.Add(New SqlParameter("@CustomerAddress", SqlDbType.VarChar, 50, "CustomerAddress"))
        cmd.Parameters.Add(New SqlParameter("@DeliveryAddress", SqlDbType.VarChar, 50, "DeliveryAddress"))
        cmd.Parameters.Add(New SqlParameter("@InvoiceAddress", SqlDbType.VarChar, 50, "InvoiceAddress"))
        cmd.Parameters.Add(New SqlParameter("@PayDays", SqlDbType.Decimal, 5, Data.ParameterDirection.Input, _
                False, CType(3, Byte), CType(0, Byte), "PayDays", Data.DataRowVersion.Current, Nothing))
        cmd.Parameters.Add(New SqlParameter("@CreditLine", SqlDbType.Decimal, 9, Data.ParameterDirection.Input, _
                False, CType(12, Byte), CType(0, Byte), "CreditLine", Data.DataRowVersion.Current, Nothing))
        cmd.Parameters.Add(New SqlParameter("@CreditBalance", SqlDbType.Decimal, 9, Data.ParameterDirection.Input, _
                False, CType(12, Byte), CType(0, Byte), "CreditBalance", Data.DataRowVersion.Current, Nothing))
        cmd.Parameters.Add(New SqlParameter("@LastDeliveryDate", SqlDbType.DateTime, 8, "LastDeliveryDate"))
        cmd.Parameters.Add(New SqlParameter("@Advance", SqlDbType.Decimal, 9, Data.ParameterDirection.Input, _
                False, CType(12, Byte), CType(0, Byte), "Advance", Data.DataRowVersion.Current, Nothing))
        cmd.Parameters.Add(New SqlParameter("@Notes", SqlDbType.VarChar, 100, "Notes"))


    End Sub
    Public Function AddCustomerID(ByVal strCriterial As String) As String

        Dim cmdMaxCMID As SqlCommand
        Dim objConn As New SqlConnection(Me.ConnectionString)
        Dim Utility As New MidaTo.Utility
        Dim strSelect As New StringBuilder
        Dim drMaxCMID As SqlDataReader
        Dim strMaxID As String = ""

        strSelect.Remove(0, strSelect.Length)
        strSelect.Append("SELECT MAX(CustomerID) AS MaxID " & _
                " From Customer  ")

        ' The trimmed criterion's length sets both the LEFT width and the parameter size, so stray
        ' spaces cannot widen the prefix match.
        strCriterial = strCriterial.Trim
        If strCriterial <> "" Then
            strSelect.Append("WHERE LEFT(CustomerID," & strCriterial.Length.ToString & ")=@Criterial")
        End If

        Try
            objConn.Open()
            cmdMaxCMID = New SqlCommand(strSelect.ToString, objConn)
            If strCriterial <> "" Then
                cmdMaxCMID.Parameters.Add("@Criterial", SqlDbType.VarChar, strCriterial.Length).Value = strCriterial
            End If
            ' CloseConnection ties the connection's lifetime to the reader, so closing the reader
            ' also releases the connection.
            drMaxCMID = cmdMaxCMID.ExecuteReader(CommandBehavior.CloseConnection)

            If drMaxCMID.Read() Then
                ' MAX returns one row holding NULL when nothing matches, so the NULL check rather
                ' than Read decides whether an ID was found.
                If Not TypeOf (drMaxCMID.Item("MaxID")) Is DBNull Then
                    strMaxID = CType(drMaxCMID.Item("MaxID"), String).Trim()
                    strMaxID = Utility.AutoIncreseNo(strMaxID)
                End If
            End If

            drMaxCMID.Close()
            objConn.Close()
        Catch SqlExcept As SqlException
            Me.SetErrorMsg(SqlExcept.Message, SqlExcept.Number)
        Catch Exception As Exception
            Me.SetErrorMsg(Exception.Message)
        End Try

        ' Reached when no matching ID exists or the query failed. Without a criterion the first ID
        ' is "0001"; with one, the criterion is passed to Utility.FullString with a length of 8.
        If strMaxID = "" Then
            If strCriterial = "" Then
                strMaxID = "0001"
            Else
                strMaxID = strCriterial
                strMaxID = Utility.FullString(strMaxID, 8)
            End If
        End If

        Return strMaxID

    End Function
    ''' <summary>
    ''' 檢查客戶編號是否已經存在。
    ''' </summary>
    ''' <param name="CurrentID">欲檢查的客戶編號</param>
    ''' <returns>True表示可以使用；False表示已存在</returns>
    Public Function CheckCustomerID(ByVal CurrentID As String) As Boolean

        Dim cmd As SqlCommand
        Dim objConn As New SqlConnection(Me.ConnectionString)
        Dim lngCounter As Long = 0

        cmd = New SqlCommand("sp_INVCheckCustomerID", objConn)
        objConn.Open()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@CustomerID", SqlDbType.VarChar, 8)
        cmd.Parameters("@CustomerID").Value = CurrentID

        ' ExecuteScalar returns the procedure's first column of the first row; if it yields no row
        ' at all, the Nothing result converts to 0 and the ID counts as free.
        lngCounter = CType(cmd.ExecuteScalar, Integer)

        objConn.Close()

        Return IIf(lngCounter = 0, True, False)

    End Function

    ''' <summary>
    ''' Returns True when sp_INVCheckCustomerUnifyNo reports a count of zero for the given unify
    ''' number, that is, when no customer holds it yet. It follows the same pattern as
    ''' CheckCustomerID.
    ''' </summary>
    Public Function CheckCustomerUnifyNo(ByVal CurrentUnifyNo As String) As Boolean

        Dim cmd As SqlCommand
        Dim objConn As New SqlConnection(Me.ConnectionString)
        Dim lngCounter As Long = 0

        cmd = New SqlCommand("sp_INVCheckCustomerUnifyNo", objConn)
        objConn.Open()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
        cmd.Parameters("@UnifyNo").Value = CurrentUnifyNo

        lngCounter = CType(cmd.ExecuteScalar, Integer)

        objConn.Close()

        Return IIf(lngCounter = 0, True, False)

    End Function
#Region "儲存資料與新增資料"
    ''' <summary>
    ''' Delegates to UpdateDataSet, which applies every pending change in the dataset's Customer
    ''' table, including deletes and edits as well as new rows.
    ''' </summary>
    Protected Overrides Function RunAddData(ByRef inDS As System.Data.DataSet) As Boolean

        Try
            Return UpdateDataSet(inDS)
        Catch Exception As Exception
            Me.SetErrorMsg(Exception.Message)
            Return False
        End Try

    End Function
#End Region

#Region "刪除資料"
    ''' <summary>
    ''' Goes through the same UpdateDataSet as adding, so any added or modified rows in the dataset
    ''' are saved along with the deletions.
    ''' </summary>
    Protected Overrides Function RunDeleteData(ByRef inDS As System.Data.DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch Exception As Exception
            Me.SetErrorMsg(Exception.Message)
            Return False
        End Try

    End Function
#End Region

#Region "做資料的修改"
    ''' <summary>
    ''' Like the add and delete paths, this passes the whole dataset to UpdateDataSet, and the
    ''' adapter chooses INSERT, UPDATE or DELETE from each row's state.
    ''' </summary>
    Protected Overrides Function RunModifyData(ByRef inDS As System.Data.DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch Exception As Exception
            Me.SetErrorMsg(Exception.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 不管新增資料,修改資料與刪除資料都用同一個程式來做實際與資料庫連接
    ''' </summary>
    ''' <param name="inDS">輸入傳到這個要被處理的dataset</param>
    Protected Overrides Function UpdateDataSet(ByRef inDS As System.Data.DataSet) As Boolean
        Dim retVal As Boolean

        ' A missing dataset leaves the function with its default value False and records no error
        ' message.
        If inDS Is Nothing Then Exit Function

        Dim strTable As String = "Customer"

        retVal = False

        Try
            ' If CreateDataSet has not run, calling it here builds the adapter and its write
            ' commands; the select query also runs and its result is discarded.
            If sdaCustomer Is Nothing Then

                Me.CreateDataSet()

            End If

            ' The dataset must hold a table named "Customer", the same name CreateDataSet fills,
            ' or the adapter finds nothing to save.
            sdaCustomer.Update(inDS, strTable)

            retVal = True
        Catch SqlExcept As SqlException
            Me.SetErrorMsg(SqlExcept.Message, SqlExcept.Number)
        Catch Exception As Exception
            Me.SetErrorMsg(Exception.Message)
        End Try

        Return retVal

    End Function
#End Region
End Class
