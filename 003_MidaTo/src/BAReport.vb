' Builds report datasets for the five report families BA2xx (products, salesmen, customers,
' suppliers, banks), filtered by search criteria that a caller sets beforehand. The caller assigns
' the write-only properties, then calls CreateDataSet with a report name. That method assembles a
' parameterized SELECT from whichever criteria are non-empty, binds the stored values and fills
' one named table. The criteria fields stay on the instance after a call, so later reports from
' the same object reuse any filter not reset.
Imports System.Data.SqlClient
Imports SBPDAL

Public Class BAReport
    Inherits DataObject
    ''' <summary>
    ''' Adapter rebuilt by each recognized report branch and then used by the shared Fill at the end
    ''' of CreateDataSet.
    ''' </summary>
    Dim sdaBA As SqlDataAdapter
    ''' <summary>
    ''' Captured once when the instance is created, so every adapter built by this object uses the
    ''' same connection string.
    ''' </summary>
    Dim StrConnectionString As String = ConnectionString
    ' Search condition instance varaibles
    Dim mstrBegID As String = ""                    ' Begin ID
    ''' <summary>
    ''' Upper bound of the ID range when no end ID is set, so that with the default empty begin ID
    ''' the range condition admits every ID that sorts below this character.
    ''' </summary>
    Dim mstrEndID As String = Chr(255)              ' End ID
    Dim mstrBegDate As String = ""                  ' Begin Date
    Dim mstrEndDate As String = ""                  ' End Date
    Dim mstrBegDelDate As String = ""               ' Begin Delivery Date
    Dim mstrEndDelDate As String = ""               ' End Delivery Date
    ''' <summary>
    ''' Adds a Quantity-versus-SafeStock condition to the product report only; it needs no SQL
    ''' parameter.
    ''' </summary>
    Dim mblnLessSafeStock As Boolean = False        ' Less SafeStock
    Dim mstrName As String = ""                     ' Name
    Dim mstrUnifyNo As String = ""                  ' UnifyNo
    Dim mstrContactPhone1 As String = ""            ' ContactPhone1
    Dim mstrContactPhone2 As String = ""            ' ContactPhone2
    Dim mstrCustomerAddress As String = ""          ' CustomerAddress
    Dim mstrBegPurDate As String = ""               ' Begin Purchase Date
    Dim mstrEndPurDate As String = ""               ' End Purchase Date
    Dim mstrCompanyAddress As String = ""           ' CompanyAddress

    ''' <summary>
    ''' Every criterion is write-only and only stored here; nothing is validated until CreateDataSet
    ''' binds it, and an empty string means that filter is left out.
    ''' </summary>
    WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property
    WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' The trailing Chr(255) makes the end bound inclusive of longer IDs that start with
            ' the given value, e.g. EndID "C01" is stored as "C01"+Chr(255), so "C015" still
            ' satisfies ID<=@EndID when that character sorts after the others used in IDs.
            mstrEndID = Value & Chr(255)
        End Set
    End Property
    WriteOnly Property BegDate() As String
        Set(ByVal Value As String)
            mstrBegDate = Value
        End Set
    End Property
    WriteOnly Property EndDate() As String
        Set(ByVal Value As String)
            mstrEndDate = Value
        End Set
    End Property
    WriteOnly Property BegDelDate() As String
        Set(ByVal Value As String)
            mstrBegDelDate = Value
        End Set
    End Property
    WriteOnly Property EndDelDate() As String
        Set(ByVal Value As String)
            mstrEndDelDate = Value
        End Set
    End Property
    WriteOnly Property LessSafeStock() As Boolean
        Set(ByVal Value As Boolean)
            mblnLessSafeStock = Value
        End Set
    End Property
    WriteOnly Property Name() As String
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property
    WriteOnly Property UnifyNo() As String
        Set(ByVal Value As String)
            mstrUnifyNo = Value
        End Set
    End Property
    WriteOnly Property ContactPhone1() As String
        Set(ByVal Value As String)
            mstrContactPhone1 = Value
        End Set
    End Property
    WriteOnly Property ContactPhone2() As String
        Set(ByVal Value As String)
            mstrContactPhone2 = Value
        End Set
    End Property
    WriteOnly Property CustomerAddress() As String
        Set(ByVal Value As String)
            mstrCustomerAddress = Value
        End Set
    End Property
    WriteOnly Property BegPurDate() As String
        Set(ByVal Value As String)
            mstrBegPurDate = Value
        End Set
    End Property
    WriteOnly Property EndPurDate() As String
        Set(ByVal Value As String)
            mstrEndPurDate = Value
        End Set
    End Property
    WriteOnly Property CompanyAddress() As String
        Set(ByVal Value As String)
            mstrCompanyAddress = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks the table, query text and parameters by report name and returns a new DataSet holding
    ''' one table named after the source table. Each optional clause is appended only when its
    ''' criterion is non-empty. For BA240 and BA210 the ID bounds are always applied, even when no
    ''' ID was given.
    ''' </summary>
    Function CreateDataSet(ByVal strReportName As String) As DataSet

        Dim dsBA As New DataSet
        Dim sbCommand As New System.Text.StringBuilder
        Dim strTableName As String

        Try
            sbCommand.Remove(0, sbCommand.Length)
            sbCommand.Remove(0, sbCommand.Length)

            ' The report names are matched exactly and case-sensitively; BA220, BA221 and BA222
            ' share the same customer query.
            Select Case strReportName
                Case "BA240"
                    strTableName = "Product"
                    sbCommand.Append("SELECT * FROM Product ")
                    sbCommand.Append("WHERE ProductID>=@BegProductID And ProductID<=@EndProductID ")
                    ' Each date clause is paired with a parameter added below under the same
                    ' condition, so the text and the parameter collection stay in step.
                    If mstrBegDate <> "" Then sbCommand.Append("And LastPurchaseDate >=@BegDate ")
                    If mstrEndDate <> "" Then sbCommand.Append("And LastPurchaseDate<=@EndDate ")
                    If mstrBegDelDate <> "" Then sbCommand.Append("And LastDeliveryDate >=@BegDelDate ")
                    If mstrEndDelDate <> "" Then sbCommand.Append("And LastDeliveryDate<=@EndDelDate ")
                    ' Compares two columns of the same row, e.g. Quantity 5 and SafeStock 10 keeps
                    ' the row.
                    If mblnLessSafeStock = True Then sbCommand.Append("And Quantity <=SafeStock ")
                    sdaBA = New SqlDataAdapter(sbCommand.ToString, StrConnectionString)
                    With sdaBA.SelectCommand
                        .Parameters.Add("@BegProductID", SqlDbType.VarChar, 20)
                        .Parameters.Add("@EndProductID", SqlDbType.VarChar, 20)
                        .Parameters("@BegProductID").Value = mstrBegID
                        .Parameters("@EndProductID").Value = mstrEndID
                        If mstrBegDate <> "" Then
                            ' The date arrives as a string and is converted to DateTime when the
                            ' command runs; the size argument has no effect for a fixed-size type
                            ' like DateTime.
                            .Parameters.Add("@BegDate", SqlDbType.DateTime, 10)
                            .Parameters("@BegDate").Value = mstrBegDate
                        End If
                        If mstrEndDate <> "" Then
                            .Parameters.Add("@EndDate", SqlDbType.DateTime, 10)
                            .Parameters("@EndDate").Value = mstrEndDate
                        End If
                        If mstrBegDelDate <> "" Then
                            .Parameters.Add("@BegDelDate", SqlDbType.DateTime, 10)
                            .Parameters("@BegDelDate").Value = mstrBegDelDate
                        End If
                        If mstrEndDelDate <> "" Then
                            .Parameters.Add("@EndDelDate", SqlDbType.DateTime, 10)
                            .Parameters("@EndDelDate").Value = mstrEndDelDate
                        End If
                    End With
                Case "BA210"
                    strTableName = "SalesMan"
                    sbCommand.Append("SELECT * FROM SalesMan ")
                    sbCommand.Append("WHERE SalesManID>=@BegID And SalesManID <=@EndID ")
                    If mstrName <> "" Then sbCommand.Append("And ChineseName = @ChineseName")
                    sdaBA = New SqlDataAdapter(sbCommand.ToString, StrConnectionString)
                    With sdaBA.SelectCommand
                        .Parameters.Add("@BegID", SqlDbType.VarChar, 4)
                        .Parameters.Add("@EndID", SqlDbType.VarChar, 4)
                        ' Added even when the ChineseName clause was not appended, because a
                        ' parameter the text never references is simply unused.
                        .Parameters.Add("@ChineseName", SqlDbType.NVarChar, 8)
                        .Parameters("@BegID").Value = mstrBegID
                        .Parameters("@EndID").Value = mstrEndID
                        .Parameters("@ChineseName").Value = mstrName
                    End With
                Case "BA220", "BA221", "BA222"
                    strTableName = "Customer"
                    sbCommand.Append("SELECT Customer.* ,SalesMan.ChineseName FROM Customer ")
                    sbCommand.Append("LEFT OUTER JOIN SalesMan ON Customer.SalesManID = SalesMan.SalesManID ")
                    sdaBA = New SqlDataAdapter(sbCommand.ToString, StrConnectionString)
                    ' The WHERE clause is appended right after the JOIN, so the unqualified column
                    ' names here must resolve without ambiguity between Customer and SalesMan.
                    sbCommand.Append("WHERE CustomerID>=@BegID And CustomerID<=@EndID ")
                    If mstrBegDelDate <> "" Then sbCommand.Append("AND LastDeliveryDate>=@BegDelDate ")
                    If mstrEndDelDate <> "" Then sbCommand.Append("AND LastDeliveryDate <=@EndDelDate ")
                    If mstrUnifyNo <> "" Then sbCommand.Append("AND InvoiceNo = @UnifyNo ")
                    ' The Name criterion is matched as a substring of CustomerAttribName, not by
                    ' equality as in the salesman report.
                    If mstrName <> "" Then sbCommand.Append("AND CustomerAttribName LIKE @CustomerAttribName ")
                    If mstrContactPhone1 <> "" Then sbCommand.Append("AND ContactPhone1 LIKE @ContactPhone1 ")
                    If mstrContactPhone2 <> "" Then sbCommand.Append("AND ContactPhone2 LIKE @ContactPhone2 ")
                    If mstrCustomerAddress <> "" Then sbCommand.Append("AND CustomerAddress LIKE @CustomerAddress ")
                    sbCommand.Append("ORDER BY CustomerID;")

                    ' This adapter, built from the complete text including WHERE and ORDER BY, is
                    ' the one used by Fill.
                    sdaBA = New SqlDataAdapter(sbCommand.ToString, StrConnectionString)
                    With sdaBA.SelectCommand
                        ' All nine parameters are always added and given values; those whose
                        ' clause was omitted are sent but ignored.
                        .Parameters.Add("@BegID", SqlDbType.VarChar, 8)
                        .Parameters.Add("@EndID", SqlDbType.VarChar, 8)
                        .Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
                        .Parameters.Add("@CustomerAttribName", SqlDbType.NVarChar, 12)
                        .Parameters.Add("@ContactPhone1", SqlDbType.VarChar, 20)
                        .Parameters.Add("@ContactPhone2", SqlDbType.VarChar, 20)
                        .Parameters.Add("@CustomerAddress", SqlDbType.VarChar, 50)
                        .Parameters.Add("@BegDelDate", SqlDbType.DateTime, 10)
                        .Parameters.Add("@EndDelDate", SqlDbType.DateTime, 10)
                        .Parameters("@BegID").Value = mstrBegID
                        .Parameters("@EndID").Value = mstrEndID
                        .Parameters("@UnifyNo").Value = mstrUnifyNo
                        ' Wrapping in % turns LIKE into a contains-match, e.g. "Lin" becomes
                        ' "%Lin%"; an empty criterion would become "%%", but its clause is not in
                        ' the text then.
                        .Parameters("@CustomerAttribName").Value = "%" & mstrName & "%"
                        .Parameters("@ContactPhone1").Value = "%" & mstrContactPhone1 & "%"
                        .Parameters("@ContactPhone2").Value = "%" & mstrContactPhone2 & "%"
                        .Parameters("@CustomerAddress").Value = "%" & mstrCustomerAddress & "%"
                        ' An empty date becomes DBNull rather than an empty string, so the
                        ' provider is never asked to convert "" to a DateTime.
                        .Parameters("@BegDelDate").Value = IIf(mstrBegDelDate = "", DBNull.Value, mstrBegDelDate)
                        .Parameters("@EndDelDate").Value = IIf(mstrEndDelDate = "", DBNull.Value, mstrEndDelDate)

                    End With
                Case "BA230"
                    strTableName = "Supplier"
                    ' Style 111 of CONVERT returns LastPurchaseDate as yyyy/mm/dd text, so the
                    ' dataset column is a string, not a date.
                    sbCommand.Append("SELECT SupplierID, SupplierAttribName, SupplierName, InvoiceNo, Owner, RocID, Phone1, Phone2, Fax, ContactName1, ContactName2, CompanyAddress, DeliveryAddress, InvoiceAddress, CONVERT(varchar,LastPurchaseDate,111) AS LastPurchaseDate, PayDays, Prepaid FROM Supplier ")
                    sbCommand.Append("WHERE SupplierID>=@BegID And SupplierID<=@EndID ")
                    ' In WHERE, LastPurchaseDate still refers to the stored datetime column, not
                    ' the converted alias in the select list, so the date range compares real
                    ' dates.
                    If mstrBegPurDate <> "" Then sbCommand.Append("AND LastPurchaseDate>=@BegPurDate ")
                    If mstrEndPurDate <> "" Then sbCommand.Append("AND LastPurchaseDate <=@EndPurDate ")
                    ' The UnifyNo criterion is compared with InvoiceNo by exact equality, unlike
                    ' the name, phone and address criteria, which use LIKE.
                    If mstrUnifyNo <> "" Then sbCommand.Append("AND InvoiceNo = @UnifyNo ")
                    If mstrName <> "" Then sbCommand.Append("AND SupplierAttribName LIKE @SupplierAttribName ")
                    ' The ContactPhone criteria filter the supplier's Phone1 and Phone2 columns
                    ' here, while the customer report uses ContactPhone1 and ContactPhone2.
                    If mstrContactPhone1 <> "" Then sbCommand.Append("AND Phone1 LIKE @ContactPhone1 ")
                    If mstrContactPhone2 <> "" Then sbCommand.Append("AND Phone2 LIKE @ContactPhone2 ")
                    ' The supplier report filters on the CompanyAddress criterion and ignores
                    ' CustomerAddress; the customer report does the reverse.
                    If mstrCompanyAddress <> "" Then sbCommand.Append("AND CompanyAddress LIKE @CompanyAddress ")
                    sbCommand.Append("ORDER BY SupplierID;")

                    sdaBA = New SqlDataAdapter(sbCommand.ToString, StrConnectionString)
                    With sdaBA.SelectCommand
                        .Parameters.Add("@BegID", SqlDbType.VarChar, 8)
                        .Parameters.Add("@EndID", SqlDbType.VarChar, 8)
                        .Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8)
                        .Parameters.Add("@SupplierAttribName", SqlDbType.NVarChar, 12)
                        .Parameters.Add("@ContactPhone1", SqlDbType.VarChar, 20)
                        .Parameters.Add("@ContactPhone2", SqlDbType.VarChar, 20)
                        .Parameters.Add("@CompanyAddress", SqlDbType.VarChar, 50)
                        .Parameters.Add("@BegPurDate", SqlDbType.DateTime, 10)
                        .Parameters.Add("@EndPurDate", SqlDbType.DateTime, 10)
                        .Parameters("@BegID").Value = mstrBegID
                        .Parameters("@EndID").Value = mstrEndID
                        .Parameters("@UnifyNo").Value = mstrUnifyNo
                        .Parameters("@SupplierAttribName").Value = "%" & mstrName & "%"
                        .Parameters("@ContactPhone1").Value = "%" & mstrContactPhone1 & "%"
                        .Parameters("@ContactPhone2").Value = "%" & mstrContactPhone2 & "%"
                        .Parameters("@CompanyAddress").Value = "%" & mstrCompanyAddress & "%"
                        .Parameters("@BegPurDate").Value = IIf(mstrBegPurDate = "", DBNull.Value, mstrBegPurDate)
                        .Parameters("@EndPurDate").Value = IIf(mstrEndPurDate = "", DBNull.Value, mstrEndPurDate)

                    End With

                Case "BA250"
                    strTableName = "Bank"
                    sbCommand.Append("SELECT BankID, BankAttribName, BankName, AccItemID FROM Bank ")
                    sbCommand.Append("WHERE BankID>=@BegID And BankID<=@EndID ")
                    ' Only the name criterion applies to banks; date, phone and address fields set
                    ' on this instance are ignored by this branch.
                    If mstrName <> "" Then sbCommand.Append("AND BankAttribName LIKE @BankAttribName ")
                    sbCommand.Append("ORDER BY BankID;")
                    sdaBA = New SqlDataAdapter(sbCommand.ToString, StrConnectionString)
                    With sdaBA.SelectCommand
                        .Parameters.Add("@BegID", SqlDbType.VarChar, 8)
                        .Parameters.Add("@EndID", SqlDbType.VarChar, 8)
                        ' Wider than the name parameters of the other reports, so a longer search
                        ' string reaches the server untruncated.
                        .Parameters.Add("@BankAttribName", SqlDbType.VarChar, 100)
                        .Parameters("@BegID").Value = mstrBegID
                        .Parameters("@EndID").Value = mstrEndID
                        .Parameters("@BankAttribName").Value = "%" & mstrName & "%"
                    End With
            End Select


            ' The adapter opens and closes its own connection around Fill; the rows land in a
            ' table named by strTableName, which callers use to find them in the returned DataSet.
            sdaBA.Fill(dsBA, strTableName)
        Catch ex As SqlException
            Dim eMessage As String = ex.Message
            ' The SqlException is rethrown with its original stack, so callers see the database
            ' error unchanged.
            Throw
        End Try

        Return dsBA
    End Function
End Class
