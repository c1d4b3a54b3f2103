' Reads and writes Supplier rows through one SqlDataAdapter held in sdaSupplier. Callers set any
' of the write-only filter properties and then call CreateDataSet. It appends a WHERE condition
' only for each non-empty filter, fills a dsSupplier ordered by SupplierID, and attaches insert,
' delete and update commands to the adapter. RunAddData, RunDeleteData and RunModifyData all route
' through UpdateDataSet, which builds the adapter first if needed and pushes the DataSet's pending
' changes. AddSupplierID proposes the next ID from the current maximum, and the two Check
' functions query stored procedures about an ID or a unify number.
Option Explicit On 
Imports System.Data.SqlClient
Imports System.text
Imports SBPDAL

Public Class Supplier
    Inherits DALBase

    Private sdaSupplier As SqlDataAdapter
    Private mStrBegID As String = ""
    ''' <summary>
    ''' With no ID bounds set, the range test runs from the empty string up to Chr(255) alone.
    ''' </summary>
    Private mStrEndID As String = Chr(255)
    Private mStrUnifyNo As String = ""
    Private mStrSupplierAttribName As String = ""
    Private mStrCompanyAddress As String = ""
    Private mStrContactPhone1 As String = ""
    Private mStrContactPhone2 As String = ""
    ''' <summary>
    ''' Purchase dates are kept as the caller's text and only add a condition to the query when
    ''' non-empty.
    ''' </summary>
    Private mStrBegPurDate As String = ""
    Private mStrEndPurDate As String = ""

    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mStrBegID = Value
        End Set
    End Property

    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' Chr(255) follows the given end ID so that longer IDs starting with it still pass the
            ' SupplierID<=@EndID test. This relies on a collation that sorts Chr(255) after
            ' ordinary characters; for example, end ID "S01" then admits "S0105".
            mStrEndID = Value + Chr(255)
        End Set
    End Property

    Public WriteOnly Property UnifyNo() As String
        Set(ByVal Value As String)
            ' Compared exactly against the InvoiceNo column, not with LIKE.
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

    Public WriteOnly Property BegPurDate() As String
        Set(ByVal Value As String)
            mStrBegPurDate = Value
        End Set
    End Property

    Public WriteOnly Property EndPurDate() As String
        Set(ByVal Value As String)
            mStrEndPurDate = Value
        End Set
    End Property

    Public WriteOnly Property SupplierAttribName() As String
        Set(ByVal Value As String)
            mStrSupplierAttribName = Value
        End Set
    End Property

    Public WriteOnly Property CompanyAddress() As String
        Set(ByVal Value As String)
            mStrCompanyAddress = Value
        End Set
    End Property

    Public Overrides Function CreateDataSet() As DataSet
        Dim sdsSupplier As New dsSupplier
        Dim sbsqlstr As New StringBuilder

        sbsqlstr.Remove(0, sbsqlstr.Length)
        ' CONVERT style 111 makes the query return LastPurchaseDate as varchar text in yyyy/mm/dd
        ' form rather than as a date value.
        sbsqlstr.Append("SELECT SupplierID, SupplierAttribName, SupplierName, InvoiceNo, Owner, RocID, Phone1, Phone2, Fax, ContactName1, ContactName2, CompanyAddress, DeliveryAddress, InvoiceAddress, CONVERT(varchar,LastPurchaseDate,111) AS LastPurchaseDate, PayDays, Prepaid,Notes FROM Supplier ")
        sbsqlstr.Append("WHERE SupplierID>=@BegID And SupplierID<=@EndID ")
        ' Each optional condition is appended only when its filter is non-empty. Every parameter
        ' is still added below, and the statement simply ignores the ones it does not name.
        If Not mStrBegPurDate = "" Then
            sbsqlstr.Append("AND LastPurchaseDate>=@BegPurDate ")
        End If
        If Not mStrEndPurDate = "" Then
            sbsqlstr.Append("AND LastPurchaseDate <=@EndPurDate ")
        End If
        If Not mStrUnifyNo = "" Then
            sbsqlstr.Append("AND InvoiceNo = @UnifyNo ")
        End If
        If Not mStrSupplierAttribName = "" Then
            sbsqlstr.Append("AND SupplierAttribName LIKE @SupplierAttribName ")
        End If
        If Not mStrContactPhone1 = "" Then
            sbsqlstr.Append("AND Phone1 LIKE @ContactPhone1 ")
        End If
        If Not mStrContactPhone2 = "" Then
            sbsqlstr.Append("AND Phone2 LIKE @ContactPhone2 ")
        End If
        If Not mStrCompanyAddress = "" Then
            sbsqlstr.Append("AND CompanyAddress LIKE @CompanyAddress ")
        End If
        sbsqlstr.Append("ORDER BY SupplierID;")

        sdaSupplier = New SqlDataAdapter(sbsqlstr.ToString, ConnectionString)
        With sdaSupplier.SelectCommand
            .Parameters.Add("@BegID", SqlDbType.VarChar, 8)
            .Parameters.Add("@EndID", SqlDbType.VarChar, 8)
            .Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
            .Parameters.Add("@SupplierAttribName", SqlDbType.NVarChar, 12)
            .Parameters.Add("@ContactPhone1", SqlDbType.VarChar, 20)
            .Parameters.Add("@ContactPhone2", SqlDbType.VarChar, 20)
            .Parameters.Add("@CompanyAddress", SqlDbType.VarChar, 50)
            .Parameters.Add("@BegPurDate", SqlDbType.DateTime, 10)
            .Parameters.Add("@EndPurDate", SqlDbType.DateTime, 10)
            .Parameters("@BegID").Value = mStrBegID
            .Parameters("@EndID").Value = mStrEndID
            .Parameters("@UnifyNo").Value = mStrUnifyNo
            ' Text filters are wrapped in % on both sides, making them contains-matches; a
            ' CompanyAddress filter of "Road" matches any address with Road anywhere in it.
            .Parameters("@SupplierAttribName").Value = "%" & mStrSupplierAttribName & "%"
            .Parameters("@ContactPhone1").Value = "%" + mStrContactPhone1 + "%"
            .Parameters("@ContactPhone2").Value = "%" + mStrContactPhone2 + "%"
            .Parameters("@CompanyAddress").Value = "%" + mStrCompanyAddress + "%"
            ' Empty dates become DBNull. Otherwise the date text goes to a DateTime parameter, so
            ' it must be a string that converts to DateTime.
            .Parameters("@BegPurDate").Value = IIf(mStrBegPurDate = "", DBNull.Value, mStrBegPurDate)
            .Parameters("@EndPurDate").Value = IIf(mStrEndPurDate = "", DBNull.Value, mStrEndPurDate)
        End With
        ' Fill loads the typed set's Supplier table. SetSqlCommand must come after the adapter
        ' exists, because it attaches the write commands to it.
        sdaSupplier.Fill(sdsSupplier, "Supplier")
        SetSqlCommand()
        Return sdsSupplier
    End Function

    ''' <summary>
    ''' Builds the three write commands on a connection opened here and closed at the end. The
    ''' commands keep that connection, and the adapter opens and closes it itself during Update.
    ''' </summary>
    Private Sub SetSqlCommand()
        Dim sbsqlstr As New StringBuilder
        Dim scmdInsert As SqlCommand
        Dim scmdDelete As SqlCommand
        Dim scmdUpdate As SqlCommand
        Dim sprmParam As SqlParameter
        Dim scnDAL As New SqlConnection(ConnectionString)

        scnDAL.Open()

        '----------   insert   ----------
        sbsqlstr.Remove(0, sbsqlstr.Length)
        sbsqlstr.Append("INSERT INTO Supplier(SupplierID, SupplierAttribName, SupplierName, InvoiceNo, Owner, RocID, Phone1, Phone2, Fax, ContactName1, ContactName2, CompanyAddress, DeliveryAddress, InvoiceAddress, LastPurchaseDate, PayDays, Prepaid,Notes) ")
        sbsqlstr.Append("VALUES (@SupplierID, @SupplierAttribName, @SupplierName, @InvoiceNo, @Owner, @RocID, @Phone1, @Phone2, @Fax, @ContactName1, @ContactName2, @CompanyAddress, @DeliveryAddress, @InvoiceAddress, @LastPurchaseDate, @PayDays, @Prepaid,@Notes) ")
        scmdInsert = New SqlCommand(sbsqlstr.ToString, scnDAL)
        ' SetCmd supplies eighteen column parameters, one per name in the INSERT list. Unlike the
        ' SalesMan insert, this one returns no refreshed row.
        SetCmd(scmdInsert)
        sdaSupplier.InsertCommand = scmdInsert

        '---------- Delete ----------
        sbsqlstr.Remove(0, sbsqlstr.Length)
        ' Deletes by key alone, using the row's Original SupplierID, so a row whose key was edited
        ' before deletion is still found.
        scmdDelete = New SqlCommand("DELETE FROM Supplier " + _
                                      "WHERE SupplierID = @SupplierID", scnDAL)
        sprmParam = scmdDelete.Parameters.Add( _
                        "@SupplierID", SqlDbType.VarChar, 8, "SupplierID")
        sprmParam.SourceVersion = DataRowVersion.Original
        sdaSupplier.DeleteCommand = scmdDelete


        '---------- Update ----------
        sbsqlstr.Append("UPDATE Supplier SET SupplierID = @SupplierID, SupplierAttribName = @SupplierAttribName, SupplierName = @SupplierName, InvoiceNo = @InvoiceNo, Owner = @Owner, RocID = @RocID, Phone1 = @Phone1, Phone2 = @Phone2, Fax = @Fax, ContactName1 = @ContactName1, ContactName2 = @ContactName2, CompanyAddress = @CompanyAddress, DeliveryAddress = @DeliveryAddress, InvoiceAddress = @InvoiceAddress, LastPurchaseDate = @LastPurchaseDate, PayDays = @PayDays, Prepaid = @Prepaid,Notes=@Notes ")
        ' The builder holds only the UPDATE text here, because it was emptied before the delete
        ' step and the delete used a literal string.
        sbsqlstr.Append("WHERE (SupplierID = @OldSupplierID)")
        scmdUpdate = New SqlCommand(sbsqlstr.ToString, scnDAL)
        SetCmd(scmdUpdate)
        ' @OldSupplierID reads the Original version, so an edited SupplierID still finds the
        ' stored row while SET writes the new key. No other column is compared, so the last write
        ' wins.
        scmdUpdate.Parameters.Add( _
            New SqlParameter("@OldSupplierID", SqlDbType.VarChar, 8, _
            ParameterDirection.Input, False, 0, 0, _
            "SupplierID", _
            DataRowVersion.Original, Nothing))
        sprmParam.SourceVersion = DataRowVersion.Original
        sdaSupplier.UpdateCommand = scmdUpdate


        scnDAL.Close()
    End Sub

    ''' <summary>
    ''' Adds one parameter per Supplier column, each mapped to its DataRow column with a size that
    ''' caps the value length. The update command reuses these for SET and adds only the old key.
    ''' </summary>
    Private Sub SetCmd(ByRef cmd As SqlCommand)
        cmd.Parameters.Add(New SqlParameter("@SupplierID", SqlDbType.VarChar, 8, "SupplierID"))
        cmd.Parameters.Add(New SqlParameter("@SupplierAttribName", SqlDbType.NVarChar, 10, "SupplierAttribName"))
        cmd.Parameters.Add(New SqlParameter("@SupplierName", SqlDbType.NVarChar, 60, "SupplierName"))
        cmd.Parameters.Add(New SqlParameter("@InvoiceNo", SqlDbType.VarChar, 8, "InvoiceNo"))
        cmd.Parameters.Add(New SqlParameter("@Owner", SqlDbType.VarChar, 8, "Owner"))
        cmd.Parameters.Add(New SqlParameter("@RocID", SqlDbType.VarChar, 10, "RocID"))
        cmd.Parameters.Add(New SqlParameter("@Phone1", SqlDbType.VarChar, 20, "Phone1"))
        cmd.Parameters.Add(New SqlParameter("@Phone2", SqlDbType.VarChar, 20, "Phone2"))
        cmd.Parameters.Add(New SqlParameter("@Fax", SqlDbType.VarChar, 20, "Fax"))
        cmd.Parameters.Add(New SqlParameter("@ContactName1", SqlDbType.VarChar, 8, "ContactName1"))
        cmd.Parameters.Add(New SqlParameter("@ContactName2", SqlDbType.VarChar, 8, "ContactName2"))
        cmd.Parameters.Add(New SqlParameter("@CompanyAddress", SqlDbType.VarChar, 50, "CompanyAddress"))
        cmd.Parameters.Add(New SqlParameter("@DeliveryAddress", SqlDbType.VarChar, 50, "DeliveryAddress"))
        cmd.Parameters.Add(New SqlParameter("@InvoiceAddress", SqlDbType.VarChar, 50, "InvoiceAddress"))
        cmd.Parameters.Add(New SqlParameter("@LastPurchaseDate", SqlDbType.DateTime, 8, "LastPurchaseDate"))
        ' PayDays and Prepaid are decimals with scale 0 and precision 3 and 12, describing whole
        ' numbers of up to 3 and 12 digits.
        cmd.Parameters.Add(New SqlParameter("@PayDays", SqlDbType.Decimal, 5, ParameterDirection.Input, False, CType(3, Byte), CType(0, Byte), "PayDays", DataRowVersion.Current, Nothing))
        cmd.Parameters.Add(New SqlParameter("@Prepaid", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(12, Byte), CType(0, Byte), "Prepaid", DataRowVersion.Current, Nothing))
        cmd.Parameters.Add(New SqlParameter("@Notes", SqlDbType.VarChar, 100, "Notes"))
    End Sub

    '流水號自動增一
    Public Function AddSupplierID(ByVal strCriterial As String) As String
        ' Finds MAX(SupplierID), optionally among IDs whose leading characters equal the trimmed
        ' criterion, and passes that maximum through Utility.AutoIncreseNo for the next ID.
        Dim objUtility As New Utility
        Dim cnTemp As New SqlConnection(ConnectionString)
        Dim sqlComm As SqlCommand
        Dim sbsqlstr As New StringBuilder
        Dim drTemp As SqlDataReader
        Dim strNewID As String = ""

        sbsqlstr.Remove(0, sbsqlstr.Length)
        sbsqlstr.Append("SELECT MAX(SupplierID) AS MaxID ")
        sbsqlstr.Append(" From Supplier  ")
        '----If have classification
        strCriterial = strCriterial.Trim
        If Not strCriterial = "" Then
            ' The prefix length goes into the SQL text and the prefix itself into @Criterial;
            ' criterion "AB" yields LEFT(SupplierID,2)=@Criterial.
            sbsqlstr.Append("WHERE LEFT(SupplierID," & strCriterial.Length.ToString & ")=@Criterial")
        End If

        Try
            cnTemp.Open()
            sqlComm = New SqlCommand(sbsqlstr.ToString, cnTemp)
            sqlComm.Parameters.Add("@Criterial", SqlDbType.VarChar).Value = strCriterial
            drTemp = sqlComm.ExecuteReader(CommandBehavior.SingleRow)
            If drTemp.Read() Then
                ' MAX yields a single NULL row when nothing matches, so DBNull, not a failed Read,
                ' signals that no ID exists.
                If Not TypeOf (drTemp("MaxID")) Is System.DBNull Then
                    strNewID = CType(drTemp("MaxID"), String).Trim
                    strNewID = objUtility.AutoIncreseNo(strNewID)
                End If
            End If
            drTemp.Close()
            cnTemp.Close()
        Catch ex As Exception
            ' Errors are recorded, not thrown, so strNewID stays empty and the defaults below
            ' still produce an ID.
            SetErrorMsg(ex.Message)
        End Try

        ' With no match and no criterion the ID is "0001". With criterion "AB" it is "AB" given to
        ' Utility.FullString with width 8, the same size as the SupplierID parameters.
        If strNewID = "" Then
            If strCriterial = "" Then
                strNewID = "0001"
            Else
                strNewID = strCriterial
                strNewID = objUtility.FullString(strNewID, 8)
            End If
        End If

        Return strNewID
    End Function

    Public Function CheckSupplierID(ByVal CurrentID As String) As Boolean
        Dim cnTemp As New SqlConnection(ConnectionString)
        Dim sccTemp As SqlCommand

        sccTemp = New SqlCommand("sp_INVCheckSupplierID", cnTemp)
        cnTemp.Open()
        sccTemp.CommandType = CommandType.StoredProcedure
        With sccTemp
            .Parameters.Add("@SupplierID", SqlDbType.VarChar, 8)
            .Parameters("@SupplierID").Value = CurrentID
        End With
        ' Returns True only when the scalar is 0. A procedure that returns no row gives Nothing,
        ' which CInt converts to 0, so that case also reads as True.
        CheckSupplierID = IIf(CInt(sccTemp.ExecuteScalar()) = 0, True, False)
        cnTemp.Close()
    End Function

    ''' <summary>
    ''' Follows the same pattern as CheckSupplierID, asking sp_INVCheckSupplierUnifyNo about an
    ''' 8-character unify number.
    ''' </summary>
    Public Function CheckSupplierUnifyNo(ByVal CurrentUnifyNo As String) As Boolean
        Dim cnTemp As New SqlConnection(ConnectionString)
        Dim sccTemp As SqlCommand

        sccTemp = New SqlCommand("sp_INVCheckSupplierUnifyNo", cnTemp)
        cnTemp.Open()
        sccTemp.CommandType = CommandType.StoredProcedure
        With sccTemp
            .Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
            .Parameters("@UnifyNo").Value = CurrentUnifyNo
        End With
        CheckSupplierUnifyNo = IIf(CInt(sccTemp.ExecuteScalar()) = 0, True, False)

        cnTemp.Close()
    End Function

    ''' <summary>
    ''' Add, delete and modify each call UpdateDataSet, so any of them sends every pending change of
    ''' every kind in the Supplier table. This catch sees only what escapes UpdateDataSet's
    ''' handlers.
    ''' </summary>
    Protected Overrides Function RunAddData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            SetErrorMsg(e.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunDeleteData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            SetErrorMsg(e.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function RunModifyData(ByRef inDS As DataSet) As Boolean
        Try
            Return UpdateDataSet(inDS)
        Catch e As Exception
            SetErrorMsg(e.Message)
            Return False
        End Try
    End Function

    Protected Overrides Function UpdateDataSet(ByRef inDS As DataSet) As Boolean
        ' Exits with the default False and no error message when no DataSet is given.
        If inDS Is Nothing Then
            Exit Function
        End If

        Dim strTempTable As String
        strTempTable = "Supplier"
        UpdateDataSet = False

        Try
            ' Builds the adapter and its commands on demand, which also runs the SELECT with the
            ' current filters and discards the result.
            If sdaSupplier Is Nothing Then
                CreateDataSet()
            End If
            ' Applies each added, modified and deleted row in the Supplier table; True is set only
            ' once this returns without an exception.
            sdaSupplier.Update(inDS, strTempTable)
            UpdateDataSet = True
        Catch SqlExp As SqlException
            ' SQL errors also pass their server error number to SetErrorMsg, which other errors
            ' lack.
            SetErrorMsg(SqlExp.Message, SqlExp.Number)
        Catch excp As Exception
            SetErrorMsg(excp.Message)
        End Try
    End Function


End Class
