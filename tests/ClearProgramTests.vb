Imports System.Reflection
Imports jalroNex.SBPClear

''' <summary>
''' The clear program as its users run it: the main window's button opens the form, the boxes are
''' filled (IDs picked through the lookup where it says so), OK is pressed and the confirmation is
''' answered; then the rows left in the database are read.
''' </summary>
Public Class ClearProgramTests
    ''' <summary>
    ''' The success message; tests look for it in the list that Clear returns.
    ''' </summary>
    Private Const Done As String = "清除成功!!"

    ''' <summary>
    ''' Empties every business table, so each test sees only the rows it inserts itself.
    ''' </summary>
    Private Shared Sub Reset()
        Db.Clear()
    End Sub

    ''' <summary>
    ''' Returns the first column of each row as a string, joined with commas; no rows gives an empty
    ''' string. Queries that can return several rows add ORDER BY so the joined order is fixed.
    ''' GetString throws on a NULL or non-string column.
    ''' </summary>
    Private Shared Function Ids(ByVal sql As String) As String
        Dim l As New List(Of String)
        Using cn As New SqlClient.SqlConnection(Db.ConnectionString)
            cn.Open()
            Using rd = New SqlClient.SqlCommand(sql, cn).ExecuteReader()
                While rd.Read()
                    l.Add(rd.GetString(0))
                End While
            End Using
        End Using
        Return String.Join(",", l)
    End Function

    ''' <summary>Clicks the main window's button, lets fill set the form's boxes, presses OK; returns the messages shown.</summary>
    Private Shared Function Clear(ByVal button As String, ByVal fill As Action(Of Form), ByVal ParamArray answers As DialogResult()) As List(Of String)
        ' Starts the database on first use; later calls return at once.
        Db.Start()
        Dim texts As New List(Of String)
        UI.Run(Sub()
                   Dim main As New frmClearMain
                   main.Show()
                   UI.Pump()
                   ' Cleared after the main window has shown its backup warning, so the returned
                   ' list holds only what follows the button click.
                   UI.Texts.Clear()
                   For Each a In answers
                       ' Answers are queued before the click in the order the program asks.
                       ' QuotationsAfterTheUpdateQuestion passes two Yes answers, one for the
                       ' update question and one for the confirmation.
                       UI.Answers.Enqueue(a)
                   Next
                   CType(main.Controls.Find(button, True)(0), Button).PerformClick()
                   UI.Pump()
                   ' The button is expected to open the clear form as an MDI child. Index 0 takes
                   ' the first child and throws if none was opened.
                   Dim child As Form = main.MdiChildren(0)
                   ' fill runs after the form is shown and before OK, so it can set boxes or pick
                   ' IDs the way a user would.
                   fill(child)
                   CType(child.Controls.Find("bnOK", True)(0), Button).PerformClick()
                   UI.Pump()
                   texts.AddRange(UI.Texts)
                   main.Close()
               End Sub)
        Return texts
    End Function

    ''' <summary>
    ''' Find with True searches nested containers too; indexing 0 throws when no control has that
    ''' name.
    ''' </summary>
    Private Shared Sub SetText(ByVal f As Form, ByVal name As String, ByVal text As String)
        f.Controls.Find(name, True)(0).Text = text
    End Sub

    ''' <summary>Presses the lookup combo beside an ID box and picks the given ID in frmSelectData.</summary>
    Private Shared Sub Pick(ByVal f As Form, ByVal combo As String, ByVal id As String)
        ' The handler is queued before the mouse-down opens the lookup. It selects the
        ' ListViewItem whose Text equals id and presses that dialog's OK; First throws if the ID
        ' is not listed.
        UI.DialogHandlers.Enqueue(Sub(dlg)
                                      Dim lv As ListView = CType(dlg.Controls.Find("lvData", True)(0), ListView)
                                      lv.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = id).Selected = True
                                      CType(dlg.Controls.Find("bnOK", True)(0), Button).PerformClick()
                                  End Sub)
        Dim cbo As Control = f.Controls.Find(combo, True)(0)
        ' OnMouseDown is protected, so reflection raises it with a one-click left press at (5, 5)
        ' and no wheel delta, as a user pressing the combo would.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cbo, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithNineButtonsAndBackupWarning()
        Dim names As New List(Of String)
        UI.Run(Sub()
                   UI.Texts.Clear()
                   Dim main As New frmClearMain
                   main.Show()
                   UI.Pump()
                   ' Find with False looks for Panel1 only among the main window's direct
                   ' children. Only MyXPButton controls inside Panel1 are counted, and nine are
                   ' expected.
                   For Each c As Control In main.Controls.Find("Panel1", False)(0).Controls
                       If TypeOf c Is MyXPButton.MyXPButton Then names.Add(c.Name)
                   Next
                   main.Close()
               End Sub)
        Assert.Equal(9, names.Count)
        Assert.Contains("執行清檔作業前,請先執行資料庫備份!!", UI.Texts)
    End Sub

    <Fact>
    Public Sub SalesMenFromPickedIDToEnd()
        Reset()
        ' Picking S002 as the start with no end is expected to clear S002 and S003, leaving only
        ' S001.
        Db.Exec("INSERT INTO SalesMan(SalesManID, ChineseName) VALUES ('S001', '甲') INSERT INTO SalesMan(SalesManID, ChineseName) VALUES ('S002', '乙') INSERT INTO SalesMan(SalesManID, ChineseName) VALUES ('S003', '丙')")
        Dim texts = Clear("bnSalesMan", Sub(f) Pick(f, "cboBegSalesManID", "S002"), DialogResult.Yes)
        Assert.Contains(Done, texts)
        Assert.Equal("S001", Ids("SELECT SalesManID FROM SalesMan"))
    End Sub

    <Fact>
    Public Sub CustomersUpToPrefixEndID()
        Reset()
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('C01') INSERT INTO Customer(CustomerID) VALUES ('C015') INSERT INTO Customer(CustomerID) VALUES ('C02')")
        ' Only the end ID C01 is set, yet C015 is removed as well. The end bound therefore acts as
        ' a prefix: C01 and C015 go, and C02 stays.
        Clear("bnCustomer", Sub(f) SetText(f, "txEndID", "C01"), DialogResult.Yes)
        Assert.Equal("C02", Ids("SELECT CustomerID FROM Customer"))
    End Sub

    <Fact>
    Public Sub CustomerUsedByDeliveryIsRefused()
        Reset()
        ' C02 is referenced by delivery D1, so clearing up to C02 is refused. C01 is expected to
        ' remain as well, so nothing in the range is deleted when one row is refused.
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('C01') INSERT INTO Customer(CustomerID) VALUES ('C02') INSERT INTO DeliveryMaster(DeliveryID, CustomerID) VALUES ('D1', 'C02')")
        Dim texts = Clear("bnCustomer", Sub(f) Pick(f, "cboEndCustomerID", "C02"), DialogResult.Yes)
        ' The customer failure text carries more after its 清除失敗!! prefix, so only the prefix is
        ' checked.
        Assert.Contains(texts, Function(t) t.StartsWith("清除失敗!!"))
        Assert.Equal("C01,C02", Ids("SELECT CustomerID FROM Customer ORDER BY CustomerID"))
    End Sub

    <Fact>
    Public Sub SuppliersInRange()
        Reset()
        Db.Exec("INSERT INTO Supplier(SupplierID) VALUES ('A1') INSERT INTO Supplier(SupplierID) VALUES ('B1') INSERT INTO Supplier(SupplierID) VALUES ('C1')")
        Dim texts = Clear("bnSupplier", Sub(f)
                                            ' Begin and end are both B1, giving a one-ID range; A1
                                            ' and C1 lie outside it and survive.
                                            SetText(f, "txBegID", "B1")
                                            SetText(f, "txEndID", "B1")
                                        End Sub, DialogResult.Yes)
        Assert.Contains(Done, texts)
        Assert.Equal("A1,C1", Ids("SELECT SupplierID FROM Supplier ORDER BY SupplierID"))
    End Sub

    <Fact>
    Public Sub ProductsPickedByLookup()
        Reset()
        Db.Exec("INSERT INTO Product(ProductID) VALUES ('P1') INSERT INTO Product(ProductID) VALUES ('P2') INSERT INTO Product(ProductID) VALUES ('P3')")
        Clear("bnProduct", Sub(f)
                               ' Both ends are picked through the lookup; P1 and P2 are in range,
                               ' so only P3 is left.
                               Pick(f, "cboBegProductID", "P1")
                               Pick(f, "cboEndProductID", "P2")
                           End Sub, DialogResult.Yes)
        Assert.Equal("P3", Ids("SELECT ProductID FROM Product"))
    End Sub

    <Fact>
    Public Sub ReceiptsInDateRangeWithTheirDetails()
        Reset()
        ' R1 (Jan 5) is inside Jan 1–31 and R2 (Mar 5) is not. The clear removes R1's master and
        ' its detail, leaving R2 in both tables. The customer and delivery rows are inserted first
        ' so the receipts refer to existing rows.
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('C1') INSERT INTO DeliveryMaster(DeliveryID, CustomerID) VALUES ('D1', 'C1') " &
                "INSERT INTO AccountReceivableMaster(ReceiveID, ReceiveDate, CustomerID) VALUES ('R1', '2024/1/5', 'C1') " &
                "INSERT INTO AccountReceivableMaster(ReceiveID, ReceiveDate, CustomerID) VALUES ('R2', '2024/3/5', 'C1') " &
                "INSERT INTO AccountReceivableDetail(ReceiveID, DeliveryID, Balance) VALUES ('R1', 'D1', 10) " &
                "INSERT INTO AccountReceivableDetail(ReceiveID, DeliveryID, Balance) VALUES ('R2', 'D1', 20)")
        Clear("bnAccountReceivable", Sub(f)
                                         SetText(f, "txBegDate", "2024/1/1")
                                         SetText(f, "txEndDate", "2024/1/31")
                                     End Sub, DialogResult.Yes)
        Assert.Equal("R2", Ids("SELECT ReceiveID FROM AccountReceivableMaster"))
        Assert.Equal("R2", Ids("SELECT ReceiveID FROM AccountReceivableDetail"))
    End Sub

    <Fact>
    Public Sub DeliveriesInIDAndDateRange()
        Reset()
        Db.Exec("INSERT INTO Product(ProductID) VALUES ('P1') " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate) VALUES ('2024010501', '2024/1/5') " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate) VALUES ('2024010502', '2024/1/6') " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate) VALUES ('2024020101', '2024/2/1') " &
                "INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID) VALUES ('2024010501', 1, 'P1') " &
                "INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID) VALUES ('2024010502', 1, 'P1')")
        Clear("bnDelivery", Sub(f)
                                ' Only 2024010501 is inside both bounds. 2024010502 is within the
                                ' ID range but dated Jan 6, past the end date, and 2024020101 is
                                ' beyond both, so those two stay. The detail row of 2024010501
                                ' goes with its master.
                                Pick(f, "cboEndDeliveryID", "2024010502")
                                SetText(f, "txEndDate", "2024/1/5")
                            End Sub, DialogResult.Yes)
        Assert.Equal("2024010502,2024020101", Ids("SELECT DeliveryID FROM DeliveryMaster ORDER BY DeliveryID"))
        Assert.Equal("2024010502", Ids("SELECT DeliveryID FROM DeliveryDetail"))
    End Sub

    <Fact>
    Public Sub DeliveryUsedByReceiptIsRefusedWithItsDetails()
        Reset()
        ' D1 falls in the date range but is referenced by receipt R1's detail, so the clear is
        ' refused and D1's detail row stays.
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('C1') INSERT INTO Product(ProductID) VALUES ('P1') " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID) VALUES ('D1', '2024/1/5', 'C1') " &
                "INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID) VALUES ('D1', 1, 'P1') " &
                "INSERT INTO AccountReceivableMaster(ReceiveID, CustomerID) VALUES ('R1', 'C1') " &
                "INSERT INTO AccountReceivableDetail(ReceiveID, DeliveryID, Balance) VALUES ('R1', 'D1', 10)")
        Dim texts = Clear("bnDelivery", Sub(f) SetText(f, "txEndDate", "2024/1/31"), DialogResult.Yes)
        Assert.Contains("清除失敗!!", texts)
        Assert.Equal("D1", Ids("SELECT DeliveryID FROM DeliveryDetail"))
    End Sub

    <Fact>
    Public Sub PaymentsFromDatesPickedWithThePickers()
        Reset()
        Db.Exec("INSERT INTO Supplier(SupplierID) VALUES ('A1') INSERT INTO PurchaseMaster(PurchaseID, SupplierID) VALUES ('B1', 'A1') " &
                "INSERT INTO AccountPayableMaster(PaymentID, PayDate, SupplierID) VALUES ('Y1', '2024/1/5', 'A1') " &
                "INSERT INTO AccountPayableMaster(PaymentID, PayDate, SupplierID) VALUES ('Y2', '2024/3/5', 'A1') " &
                "INSERT INTO AccountPayableDetail(PaymentID, PurchaseID, Balance) VALUES ('Y1', 'B1', 10)")
        Dim boxes As New List(Of String)
        ' Setting the pickers is expected to copy their dates into the text boxes; boxes(0)
        ' captures txBegDate for the check below. Y1 (Jan 5) and its only detail are cleared,
        ' which leaves Y2 and zero payable details.
        Clear("bnAccountPayable", Sub(f)
                                      CType(f.Controls.Find("dtBegDate", True)(0), DateTimePicker).Value = New Date(2024, 1, 1)
                                      CType(f.Controls.Find("dtEndDate", True)(0), DateTimePicker).Value = New Date(2024, 1, 31)
                                      boxes.Add(f.Controls.Find("txBegDate", True)(0).Text)
                                  End Sub, DialogResult.Yes)
        Assert.Equal(New Date(2024, 1, 1), CDate(boxes(0)))
        Assert.Equal("Y2", Ids("SELECT PaymentID FROM AccountPayableMaster"))
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM AccountPayableDetail")))
    End Sub

    <Fact>
    Public Sub PurchasesInIDRange()
        Reset()
        Db.Exec("INSERT INTO Product(ProductID) VALUES ('P1') " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate) VALUES ('B1', '2024/1/5') INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate) VALUES ('B2', '2024/1/6') " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID) VALUES ('B1', 1, 'P1') INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID) VALUES ('B2', 1, 'P1')")
        ' B2 picked as the start with no end clears B2's master and detail, leaving B1 in both
        ' tables.
        Clear("bnPurchase", Sub(f) Pick(f, "cboBegPurchaseID", "B2"), DialogResult.Yes)
        Assert.Equal("B1", Ids("SELECT PurchaseID FROM PurchaseMaster"))
        Assert.Equal("B1", Ids("SELECT PurchaseID FROM PurchaseDetail"))
    End Sub

    <Fact>
    Public Sub QuotationsAfterTheUpdateQuestion()
        Reset()
        ' Q2 is expected to remain even though it sorts after the picked start Q1.
        Db.Exec("INSERT INTO QuotationMaster(QuotationNo, QuotationDate) VALUES ('Q1', '2024/1/5') INSERT INTO QuotationMaster(QuotationNo, QuotationDate) VALUES ('Q2', '2071/1/5')")
        Dim texts = Clear("bnQuotation", Sub(f) Pick(f, "cboBegQuotationNo", "Q1"), DialogResult.Yes, DialogResult.Yes)
        Assert.Contains("請確定您有下載更新報價系統,是否確定執行清檔?", texts)
        Assert.Equal("Q2", Ids("SELECT QuotationNo FROM QuotationMaster"))
    End Sub
End Class
