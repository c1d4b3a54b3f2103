Imports MidaTo

''' <summary>
''' MidaTo's document classes as a caller uses them: masters and details saved through
''' IDAL.UpdateData, the next IDs, the checks, and the lists of unsettled documents.
''' </summary>
Public Class DocumentTests
    Private Shared Sub Reset()
        Db.Clear()
        ' These names feed the document queries: PurchaseOrder filters by the supplier name 供應商,
        ' and the detail lookup returns 螺絲 as ProductName for P1.
        Db.Exec("INSERT INTO Supplier(SupplierID, SupplierAttribName) VALUES ('V1', '供應商') INSERT INTO Customer(CustomerID, CustomerAttribName) VALUES ('C1', '客戶') " &
                "INSERT INTO Product(ProductID, ProductName, Unit) VALUES ('P1', '螺絲', '個')")
    End Sub

    Private Shared Function Save(ByVal dal As SBPDAL.DALBase, ByVal ds As DataSet) As Boolean
        ' Saves through the IDAL interface, as the data layer's callers do, rather than through a
        ' DALBase member.
        Return CType(dal, SBPIDAL.IDAL).UpdateData(ds)
    End Function

    ''' <summary>
    ''' pairs alternates column name and value; an odd count throws at pairs(i + 1). The row is
    ''' added to the table, so it is in the Added state and UpdateData inserts it.
    ''' </summary>
    Private Shared Function AddRow(ByVal t As DataTable, ByVal ParamArray pairs As Object()) As DataRow
        Dim r As DataRow = t.NewRow()
        For i As Integer = 0 To pairs.Length - 1 Step 2
            r(CStr(pairs(i))) = pairs(i + 1)
        Next
        t.Rows.Add(r)
        Return r
    End Function

    <Fact>
    Public Sub PurchaseMasterBeforeDetailAndDetailBeforeMaster()
        Reset()
        Dim po As New PurchaseOrder
        Dim ds As DataSet = po.CreateDataSet()
        ' The first ID for 2024/1/5 is the date followed by 01. After the save, the next one is
        ' 2024010502.
        Dim id As String = po.AddPurchaseID("2024/1/5")
        Assert.Equal("2024010501", id)
        AddRow(ds.Tables("PurchaseMaster"), "PurchaseID", id, "PurchaseDate", "2024/01/05", "SupplierID", "V1", "PurchaseProperty", "1", "InvoiceDate", "2024/01/05", "AccountPayable", 100D, "Paid", 0D)
        AddRow(ds.Tables("PurchaseDetail"), "PurchaseID", id, "SEQ", 1, "ProductID", "P1", "PurchaseQuantity", 10D, "PurchaseAmount", 100D)
        Assert.True(Save(po, ds), po.GetMessage(False))
        Assert.Equal("2024010502", po.AddPurchaseID("2024/1/5"))
        ' Returns False here for an ID already stored.
        Assert.False(po.CheckPurchaseID(id))
        Assert.Equal("螺絲", po.SelectPurchaseDetail(id).Tables(0).Rows(0)("ProductName"))

        ' Reloads by date range and supplier name, then edits the master, edits a detail, and
        ' deletes both, saving after each step.
        po = New PurchaseOrder With {.BegDate = "2024/1/1", .EndDate = "2024/1/31", .Supplier = "供應商"}
        ds = po.CreateDataSet()
        Assert.Equal(1, ds.Tables("PurchaseMaster").Rows.Count)
        ds.Tables("PurchaseMaster").Rows(0)("Notes") = "改"
        Assert.True(po.UpdateMaster(ds))
        Assert.Equal("改", Db.Scalar("SELECT Notes FROM PurchaseMaster"))
        ds = po.CreateDataSet()
        ' Changing SEQ makes the loaded row Modified, so the save updates the stored row to 2.
        ds.Tables("PurchaseDetail").Rows(0)("SEQ") = 2
        Assert.True(Save(po, ds), po.GetMessage(False))
        Assert.Equal(2, CInt(Db.Scalar("SELECT SEQ FROM PurchaseDetail")))
        ds = po.CreateDataSet()
        ds.Tables("PurchaseMaster").Rows(0).Delete()
        ' Both rows are deleted and saved together; the assertion then expects no master left.
        ds.Tables("PurchaseDetail").Rows(0).Delete()
        Assert.True(Save(po, ds), po.GetMessage(False))
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM PurchaseMaster")))
    End Sub

    <Fact>
    Public Sub DeliverySaveAndNextID()
        Reset()
        Dim dl As New DeliveryOrder
        Dim ds As DataSet = dl.CreateDataSet()
        Dim id As String = dl.AddDeliveryID("2024/2/1")
        AddRow(ds.Tables("DeliveryMaster"), "DeliveryID", id, "DeliveryDate", "2024/02/01", "CustomerID", "C1", "DeliveryProperty", "1", "InvoiceDate", "2024/02/01", "AccountReceivable", 50D, "Received", 0D)
        AddRow(ds.Tables("DeliveryDetail"), "DeliveryID", id, "SEQ", 1, "ProductID", "P1", "SalesQuantity", 5D, "SalesAmount", 50D)
        Assert.True(Save(dl, ds), dl.GetMessage(False))
        ' The same numbering as purchases: 2024020101 first, then 2024020102 for the next one on
        ' that date.
        Assert.Equal("2024020102", dl.AddDeliveryID("2024/2/1"))
        Assert.False(dl.CheckDeliveryID(id))
        Assert.Equal(5D, CDec(dl.SelectDeliveryDetail(id).Tables(0).Rows(0)("SalesQuantity")))
        ' The new delivery owes 50 with nothing received, so it is listed for C1.
        Assert.Equal(1, New SelectDeliveryID With {.CustomerID = "C1"}.CreateDataSet().Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub StockCountBooksTheDifferencesAsAPurchase()
        Reset()
        ' Before the count date, P1 was bought 10 times and P2 3 times, both in B1.
        Db.Exec("INSERT INTO Product(ProductID) VALUES ('P2') INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, PurchaseProperty) VALUES ('B1', '2024/1/5', '1') " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('B1', 1, 'P1', 10, 100) " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('B1', 2, 'P2', 3, 30)")
        Dim ad As New AdjustOrder With {.EndDate = "2024/2/1"}
        Dim no As String = ad.AddAdjustNo("2024/2/1")
        Assert.True(ad.InsertAdjustMaster(no, "2024/2/1"))
        Assert.True(ad.InsertAdjustData(no))
        ' The single-row scalar reads P1's detail, whose FinalQTY of 10 equals the quantity
        ' purchased.
        Assert.Equal(10D, CDec(Db.Scalar("SELECT FinalQTY FROM AdjustDetail")))
        ad = New AdjustOrder With {.BegID = no, .EndID = no}
        Dim ds As DataSet = ad.CreateDataSet()
        ' Assumes the detail rows come back as P1 then P2. P1 counted 12 against 10 gives the
        ' difference of 2 checked on the booked purchase; P2 counted 1 against 3 also differs.
        ds.Tables("AdjustDetail").Rows(0)("AdjustQTY") = 12D
        ds.Tables("AdjustDetail").Rows(1)("AdjustQTY") = 1D
        ds.Tables("AdjustMaster").Rows(0)("Notes") = "count"
        Assert.True(Save(ad, ds), ad.GetMessage(False))
        Assert.Equal("count", Db.Scalar("SELECT Notes FROM AdjustMaster"))
        Dim pid As String = ""
        ' An empty string means success, and pid receives the new purchase ID. That purchase is
        ' read back with IsPurchase False and carries PurchaseProperty "4", with one detail line
        ' per differing product (SEQ 1 and 2).
        Assert.Equal("", ad.InsertInventory(no, pid))
        Dim booked As DataSet = New PurchaseOrder With {.BegID = pid, .EndID = pid, .IsPurchase = False}.CreateDataSet()
        Assert.Equal("4", booked.Tables("PurchaseMaster").Rows(0)("PurchaseProperty"))
        Assert.Equal(2D, CDec(booked.Tables("PurchaseDetail").Rows(0)("PurchaseQuantity")))
        Assert.Equal("1,2", String.Join(",", booked.Tables("PurchaseDetail").Rows.Cast(Of DataRow).Select(Function(r) r("SEQ"))))
    End Sub

    <Fact>
    Public Sub ReceiptWithNoteListedUntilTheDeliveryIsSettled()
        Reset()
        ' D1 owes 100 and D2 owes nothing, so only D1 is listed as unsettled.
        Db.Exec("INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID, AccountReceivable, Received) VALUES ('D1', '2024/2/1', 'C1', 100, 0) " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID, AccountReceivable, Received) VALUES ('D2', '2024/2/2', 'C1', 0, 0)")
        Dim unpaid As New SelectDeliveryID With {.CustomerID = "C1"}
        Assert.Equal("D1", unpaid.CreateDataSet().Tables(0).Rows(0)("DeliveryID"))
        Dim ar As New AccountReceiveable
        Dim ds As DataSet = ar.CreateDataSet()
        Dim id As String = ar.AddReceiveID("2024/2/10")
        AddRow(ds.Tables("AccountReceivableMaster"), "ReceiveID", id, "ReceiveDate", "2024/02/10", "CustomerID", "C1", "NoteNo", "N001", "ReceiveAmount", 100D, "Notes", "支票")
        AddRow(ds.Tables("AccountReceivableDetail"), "ReceiveID", id, "DeliveryID", "D1", "Balance", 100D)
        AddRow(ds.Tables("AccountReceivableDetail"), "ReceiveID", id, "DeliveryID", "D2", "Balance", 0D)
        Assert.True(Save(ar, ds), ar.GetMessage(False))
        ' One line deleted leaves the other; a line's delivery can be changed.
        ds = New AccountReceiveable With {.BegID = id, .EndID = id}.CreateDataSet()
        ' Deletes only D2's line and saves, leaving D1's line. The next reload then moves that
        ' line to D2.
        ds.Tables("AccountReceivableDetail").Select("DeliveryID = 'D2'")(0).Delete()
        Assert.True(Save(ar, ds), ar.GetMessage(False))
        ds = New AccountReceiveable With {.BegID = id, .EndID = id}.CreateDataSet()
        ds.Tables("AccountReceivableDetail").Rows(0)("DeliveryID") = "D2"
        Assert.True(Save(ar, ds), ar.GetMessage(False))
        Assert.Equal("D2", Db.Scalar("SELECT DeliveryID FROM AccountReceivableDetail"))
        Assert.False(ar.CheckReceiveID(id))
        Assert.Equal("支票", Db.Scalar("SELECT Notes FROM AccountReceivableMaster"))
        ' The receipt is found by its note number range alone.
        Dim found As DataSet = New AccountReceiveable With {.BegNo = "N001", .EndNo = "N001"}.CreateDataSet()
        Assert.Equal(1, found.Tables("AccountReceivableMaster").Rows.Count)
        ' Once Received equals AccountReceivable, D1 drops out of the unsettled list.
        Db.Exec("UPDATE DeliveryMaster SET Received = 100 WHERE DeliveryID = 'D1'")
        Assert.Equal(0, unpaid.CreateDataSet().Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub PaymentListedUntilThePurchaseIsPaid()
        Reset()
        ' B1 owes 80 and B2 owes nothing, so only B1 is unpaid.
        Db.Exec("INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, AccountPayable, Paid) VALUES ('B1', '2024/1/5', 'V1', 80, 0) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, AccountPayable, Paid) VALUES ('B2', '2024/1/6', 'V1', 0, 0)")
        Dim unpaid As New SelectPurchaseID With {.SupplierID = "V1"}
        Assert.Equal(1, unpaid.CreateDataSet().Tables(0).Rows.Count)
        Dim ap As New AccountPayable
        Dim ds As DataSet = ap.CreateDataSet()
        Dim id As String = ap.AddPaymentID("2024/1/20")
        AddRow(ds.Tables("AccountPayableMaster"), "PaymentID", id, "PayDate", "2024/01/20", "SupplierID", "V1", "NoteNo", "K9", "PayAmount", 80D)
        AddRow(ds.Tables("AccountPayableDetail"), "PaymentID", id, "PurchaseID", "B1", "Balance", 80D)
        Assert.True(Save(ap, ds), ap.GetMessage(False))
        Assert.False(ap.CheckPaymentID(id))
        ' BegNo alone, with no EndNo, finds the payment by its note number K9.
        Assert.Equal(1, New AccountPayable With {.BegNo = "K9"}.CreateDataSet().Tables("AccountPayableMaster").Rows.Count)
        ds = New AccountPayable With {.BegID = id, .EndID = id}.CreateDataSet()
        ' Moving the saved line to B2 shows that a payment line's purchase can be changed.
        ds.Tables("AccountPayableDetail").Rows(0)("PurchaseID") = "B2"
        Assert.True(Save(ap, ds), ap.GetMessage(False))
        Assert.Equal("B2", Db.Scalar("SELECT PurchaseID FROM AccountPayableDetail"))
        Db.Exec("UPDATE PurchaseMaster SET Paid = 80 WHERE PurchaseID = 'B1'")
        Assert.Equal(0, unpaid.CreateDataSet().Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub InvoicesSavedNumberedAndReported()
        Reset()
        Dim iv As New IV100
        Dim ds As DataSet = iv.CreateDataSet()
        Dim bill As String = iv.AddInvoiceBill("")
        AddRow(ds.Tables("InvoiceMaster"), "InvoiceBill", bill, "InvoiceNo", "AB00000001", "DBType", "3", "InvoiceDate", "2024/03/01", "CustomerID", "C1", "SumSaleAMT", 100D, "SumTax", 5D, "SumAMT", 105D)
        AddRow(ds.Tables("InvoiceDetail"), "InvoiceBill", bill, "SEQ", 1, "ProductID", "P1", "QTY", 2D, "Price", 50D, "SaleAMT", 100D)
        AddRow(ds.Tables("InvoiceDetail"), "InvoiceBill", bill, "SEQ", 2, "ProductID", "P1", "QTY", 2D, "Price", 50D, "SaleAMT", 100D)
        Assert.True(Save(iv, ds), iv.GetMessage(False))
        Assert.False(iv.CheckInvoiceNo("AB00000001"))
        ' The highest stored AB number is AB00000001, so the next is AB00000002. AddInvoiceNo
        ' increments while keeping the width: AB00000009 becomes AB00000010.
        Assert.Equal("AB00000002", iv.MaxInvoiceNo("AB"))
        Assert.Equal("AB00000010", iv.AddInvoiceNo("AB00000009"))
        ' With IV100T, DBType "3" matches the saved invoice and "2" matches nothing. IV100D with
        ' "0" returns two rows, one per saved detail line.
        Dim t As DataTable = New IV100 With {.DBType = "3"}.CreateRPTDataSet("IV100T").Tables("IV100")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(0, New IV100 With {.DBType = "2"}.CreateRPTDataSet("IV100T").Tables("IV100").Rows.Count)
        Assert.Equal(2, New IV100 With {.DBType = "0"}.CreateRPTDataSet("IV100D").Tables("IV100").Rows.Count)
    End Sub
End Class
