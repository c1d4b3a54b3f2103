' Reads and writes the Product table of a SQL Server database for a data-access layer built on
' DALBase. CreateDataSet fills a dsProduct with rows filtered by an ID range and an optional name
' prefix, then attaches insert, delete and update commands to the same adapter field. The
' RunAddData, RunDeleteData and RunModifyData overrides all go through UpdateDataSet, which pushes
' the changed rows back through that adapter and builds it first by calling CreateDataSet if it
' does not exist yet. AddProductID, CheckProductID and UpdateLastQTY each open their own
' connection and work apart from the adapter.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Public Class Product
    Inherits SBPDAL.DALBase
    ''' <summary>
    ''' Shared by CreateDataSet, SetSqlCommand and UpdateDataSet, so the commands for saving rows
    ''' live on the same adapter that loaded them.
    ''' </summary>
    Dim sdaProducts As SqlDataAdapter

    Private mstrBegID As String = ""
    ''' <summary>
    ''' The default upper bound is a single Chr(255), so with no EndID set the range filter accepts
    ''' IDs that sort below that character.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    Private mstrProductName As String = ""

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' The suffix keeps IDs that begin with the given end value inside the range, so an
            ' EndID of "A10" can still let "A105" pass the <= test wherever Chr(255) sorts above
            ' the digits.
            mstrEndID = Value & Chr(255)
        End Set
    End Property

    Public WriteOnly Property ProductName() As String
        Set(ByVal Value As String)
            ' The trailing wildcard turns the LIKE test into a prefix match, so "Bolt" matches
            ' "Bolt M6".
            mstrProductName = Value & "%"
        End Set
    End Property

    Public Overrides Function CreateDataSet() As DataSet

        Dim strConn As String = Me.ConnectionString
        Dim dsProducts As dsProduct
        Dim strSQL As New System.Text.StringBuilder

        dsProducts = New dsProduct

        With strSQL
            .Remove(0, .Length)
            .Append("SELECT ProductID, ProductName, SafeStock, ")
            .Append("Quantity, Price, UserNo, ModUser, Unit, Notes,HProductID,HItemSpec FROM Product ")
            .Append("WHERE ProductID>=@BegID And ProductID<=@EndID ")

            ' The name filter is added only after ProductName was set. @ProductName is still added
            ' as a parameter below, and the query then simply does not use it.
            If mstrProductName > "" Then
                .Append("And ProductName LIKE @ProductName ")
            End If

            .Append("order by Product.ProductID; ")

        End With

        sdaProducts = New SqlDataAdapter(strSQL.ToString, strConn)

        With sdaProducts.SelectCommand
            .Parameters.Add("@BegID", SqlDbType.VarChar, 20)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 20)
            .Parameters.Add("@ProductName", SqlDbType.NVarChar, 100)
            .Parameters("@BegID").Value = mstrBegID
            .Parameters("@EndID").Value = mstrEndID
            .Parameters("@ProductName").Value = mstrProductName
        End With

        sdaProducts.Fill(dsProducts, "Product")

        ' Runs after Fill because it assigns the save commands to the adapter created just above.
        Call SetSqlCommand()

        Return dsProducts

    End Function

    Private Sub SetSqlCommand()

        Dim cmd As SqlCommand
        Dim strSQL As New System.Text.StringBuilder
        Dim sqlConn As New SqlConnection(Me.ConnectionString)
        Dim prmTmp As SqlParameter

        sqlConn.Open()

        'for Insert
        With strSQL
            .Remove(0, .Length)
            .Append("INSERT INTO Product (")
            .Append("ProductID,ProductName,SafeStock,LastPurchaseDate,LastDeliveryDate,Quantity,Price,Unit,Notes,HProductID,HItemSpec) ")
            .Append("VALUES (@ProductID,@ProductName,@SafeStock,@LastPurchaseDate,@LastDeliveryDate,@Quantity,@Price,@Unit,@Notes,@HProductID,@HItemSpec) ")
        End With
        cmd = New SqlCommand(strSQL.ToString, sqlConn)
        SetCmd(cmd)
        sdaProducts.InsertCommand = cmd

        'for Delete
        cmd = New SqlCommand("DELETE FROM Product WHERE ProductID = @ProductID", sqlConn)
        prmTmp = cmd.Parameters.Add("@ProductID", SqlDbType.VarChar, 20, "ProductID")
        ' The Original version supplies the key the row had when it was loaded, which is the value
        ' still stored in the database for a deleted row.
        prmTmp.SourceVersion = DataRowVersion.Original

        sdaProducts.DeleteCommand = cmd

        'For Update
        With strSQL
            .Remove(0, .Length)
            .Append("UPDATE Product SET ")
            .Append("ProductID = @ProductID,ProductName = @ProductName,")
            .Append("SafeStock = @SafeStock,")
            .Append("LastPurchaseDate = @LastPurchaseDate,LastDeliveryDate = @LastDeliveryDate,")
            .Append("Quantity=@Quantity,Price=@Price,")
            .Append("HProductID=@HProductID,HItemSpec=@HItemSpec, ")
            .Append("Unit=@Unit,Notes=@Notes ")
            .Append("WHERE ProductID=@oldProductID ")
        End With
        cmd = New SqlCommand(strSQL.ToString, sqlConn)
        SetCmd(cmd)
        ' @ProductID carries the current value and @oldProductID the loaded value, so an update
        ' can change a product's ID and still find its old row.
        prmTmp = cmd.Parameters.Add("@oldProductID", SqlDbType.VarChar, 20, "ProductID")
        prmTmp.SourceVersion = DataRowVersion.Original
        sdaProducts.UpdateCommand = cmd

        ' The commands keep their reference to this closed connection. SqlDataAdapter.Update opens
        ' a closed connection for the save and closes it again afterward.
        sqlConn.Close()

    End Sub

    ''' <summary>
    ''' Each parameter is bound to a source column, so the adapter takes its value from the row it
    ''' is saving. The insert and update commands share this list.
    ''' </summary>
    Private Sub SetCmd(ByRef cmd As SqlCommand)

        cmd.Parameters.Add("@ProductID", SqlDbType.VarChar, 20, "ProductID")
        cmd.Parameters.Add("@ProductName", SqlDbType.NVarChar, 100, "ProductName")
        cmd.Parameters.Add("@SafeStock", SqlDbType.Decimal, 13, "SafeStock")
        cmd.Parameters.Add("@LastPurchaseDate", SqlDbType.DateTime, 8, "LastPurchaseDate")
        cmd.Parameters.Add("@LastDeliveryDate", SqlDbType.DateTime, 8, "LastDeliveryDate")
        cmd.Parameters.Add("@Quantity", SqlDbType.Decimal, 13, "Quantity")
        cmd.Parameters.Add("@Price", SqlDbType.Real, 13, "Price")
        cmd.Parameters.Add("@Unit", SqlDbType.VarChar, 4, "Unit")
        cmd.Parameters.Add("@Notes", SqlDbType.VarChar, 50, "Notes")
        cmd.Parameters.Add("@HProductID", SqlDbType.VarChar, 50, "HProductID")
        cmd.Parameters.Add("@HItemSpec", SqlDbType.VarChar, 30, "HItemSpec")

    End Sub

    ''' <summary>
    ''' Returns an array of three values: the next ID, then the name and the unit of the product
    ''' that currently holds the highest matching ID.
    ''' </summary>
    Public Function AddProductID(ByVal strCriterial As String) As String()

        Dim Ut As New Utility
        Dim sqlConn As New SqlConnection(Me.ConnectionString)
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader
        Dim strSQL As New System.Text.StringBuilder
        Dim strMax As String = ""
        Dim strName As String = ""
        Dim strUnit As String = ""
        Dim Singles(2) As String

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append("SELECT ProductID, ProductName,Unit  From Product  ")
        strSQL.Append("WHERE ProductID IN ")
        strSQL.Append("(SELECT  MAX(ProductID) FROM Product ")

        strCriterial = strCriterial.Trim()
        If strCriterial <> "" Then
            ' With a criterion of "AB", the subquery limits itself to IDs whose first 2 characters
            ' equal "AB". The length goes into the SQL text, and the value is sent as a parameter.
            strSQL.Append("WHERE LEFT(ProductID," & strCriterial.Length.ToString & ")=@Criterial")
        End If

        strSQL.Append(")")

        Try
            'Open connection
            sqlConn.Open()
            cmd = New SqlCommand(strSQL.ToString, sqlConn)
            cmd.Parameters.AddWithValue("@Criterial", strCriterial)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If dr.Read() Then
                If Not TypeOf (dr("ProductID")) Is DBNull Then

                    strMax = CType(dr("ProductID"), String).Trim
                    ' The highest existing ID is passed through Ut.AutoIncreseNo, and the result
                    ' becomes the suggested new ID.
                    strMax = Ut.AutoIncreseNo(strMax)

                    strName = IIf(IsDBNull(dr.Item("ProductName")) = False, dr.Item("ProductName"), "").ToString.Trim
                    strUnit = IIf(IsDBNull(dr.Item("Unit")) = False, dr.Item("Unit"), "").ToString.Trim

                End If
            End If

            dr.Close()
            sqlConn.Close()
        Catch objException As Exception
            ' After a failure the message is stored, and the defaults below still produce a
            ' result.
            Me.SetErrorMsg(objException.Message)
        End Try

        ' This applies when no row matched or the query failed. The result is "0001" with no
        ' criterion; otherwise it is the criterion passed through Ut.FullString with 10.
        If strMax = "" Then
            If strCriterial = "" Then
                strMax = "0001"
            Else
                strMax = strCriterial
                strMax = Ut.FullString(strMax, 10)
            End If
        End If

        Singles(0) = strMax
        Singles(1) = strName
        Singles(2) = strUnit
        Return Singles

    End Function

    Public Function CheckProductID(ByVal CurrentID As String) As Boolean

        Dim sqlConn As New SqlConnection(Me.ConnectionString)
        Dim cmdCount As New SqlCommand("sp_INVCheckProductID", sqlConn)
        Dim iTmp As Integer

        sqlConn.Open()
        cmdCount.CommandType = CommandType.StoredProcedure
        cmdCount.Parameters.Add("@ProductID", SqlDbType.VarChar, 20)
        cmdCount.Parameters("@ProductID").Value = CurrentID

        iTmp = cmdCount.ExecuteScalar
        sqlConn.Close()

        ' Returns True only when the stored procedure's scalar result is 0. The implicit
        ' conversion to Integer depends on Option Strict Off.
        If iTmp = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function UpdateLastQTY() As Boolean

        Dim sqlConn As New SqlConnection(Me.ConnectionString)
        Dim cmdUpdate As New SqlCommand("sp_UpdateLastQTY", sqlConn)
        Dim intUpdate As Integer
        Dim blnTmp As Boolean = False

        sqlConn.Open()
        cmdUpdate.CommandType = CommandType.StoredProcedure

        Try
            intUpdate = cmdUpdate.ExecuteNonQuery
            ' True only if at least one row was affected. An exception leaves False, with its
            ' message for GetMessage.
            If intUpdate >= 1 Then
                blnTmp = True
            End If
        Catch objException As Exception
            SetErrorMsg(objException.Message)
        End Try

        sqlConn.Close()
        Return blnTmp

    End Function

    ''' <summary>
    ''' Add, delete and modify all share UpdateDataSet, because the adapter chooses insert, delete
    ''' or update from each row's state.
    ''' </summary>
    Protected Overrides Function RunAddData(ByRef inDS As System.Data.DataSet) As Boolean

        Try
            Return UpdateDataSet(inDS)
        Catch objException As Exception
            SetErrorMsg(objException.Message)
            Return False
        End Try

    End Function
    Protected Overrides Function RunDeleteData(ByRef inDS As System.Data.DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch objException As Exception
            SetErrorMsg(objException.Message)
            Return False
        End Try
    End Function
    Protected Overrides Function RunModifyData(ByRef inDS As System.Data.DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch objException As Exception
            SetErrorMsg(objException.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean

        If inDS Is Nothing Then Return Nothing

        Dim sTableName As String = "Product"
        Dim bRet As Boolean = False

        Try
            ' If no dataset has been loaded yet, CreateDataSet builds the adapter and its
            ' commands. It also runs the select with the current filters and discards that result.
            If sdaProducts Is Nothing Then
                CreateDataSet()
            End If

            sdaProducts.Update(inDS, sTableName)
            bRet = True

        Catch sqlExc As SqlClient.SqlException
            ' SQL errors also pass their error number to SetErrorMsg. Any other exception passes
            ' only its message.
            SetErrorMsg(sqlExc.Message, sqlExc.Number)
        Catch objException As Exception
            SetErrorMsg(objException.Message)
        End Try

        Return bRet

    End Function

End Class
