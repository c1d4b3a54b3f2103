Imports MidaTo

''' <summary>
''' MidaTo's master-data classes as a caller uses them: set the filters, CreateDataSet, change the
''' rows, save through IDAL.UpdateData, query again.
''' </summary>
Public Class MasterDataTests
    Private Shared Sub Reset()
        Db.Clear()
    End Sub

    Private Shared Function Save(ByVal dal As SBPDAL.DALBase, ByVal ds As DataSet) As Boolean
        Return CType(dal, SBPIDAL.IDAL).UpdateData(ds)
    End Function

    <Fact>
    Public Sub CustomerQuerySaveAndIDs()
        Reset()
        ' C01 passes every filter below, C015 shares its prefix, C02 lies past it, and only C01
        ' has an invoice number, a salesman and a delivery date.
        Db.Exec("INSERT INTO SalesMan(SalesManID, ChineseName) VALUES ('S1', '王')" &
                "INSERT INTO Customer(CustomerID, CustomerAttribName, InvoiceNo, SalesManID, LastDeliveryDate) VALUES ('C01', '甲公司', '12345678', 'S1', '2024/1/5')" &
                "INSERT INTO Customer(CustomerID, CustomerAttribName) VALUES ('C015', '乙公司') INSERT INTO Customer(CustomerID) VALUES ('C02')")
        Dim c As New Customer With {.EndID = "C01", .BegDelDate = "2024/1/1"}
        Dim ds As DataSet = c.CreateDataSet()
        Dim t As DataTable = ds.Tables("Customer")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal("王", t.Rows(0)("ChineseName"))
        Assert.Equal("2024/01/05", t.Rows(0)("LastDeliveryDate"))

        ' With only EndID set, C01 and C015 come back but not C02, so the end bound takes in IDs
        ' that begin with it.
        c = New Customer With {.EndID = "C01"}
        ds = c.CreateDataSet()
        t = ds.Tables("Customer")
        Assert.Equal(2, t.Rows.Count)
        ' Rows arrive in ID order, so this renames C01 to C03, deletes C015 and adds C04, putting
        ' an update, a delete and an insert into one save.
        t.Rows(0)("CustomerID") = "C03"
        t.Rows(1).Delete()
        Dim r As DataRow = t.NewRow()
        r("CustomerID") = "C04"
        r("CustomerAttribName") = "丁公司"
        t.Rows.Add(r)
        Assert.True(Save(c, ds), c.GetMessage(False))
        ' An unfiltered Customer reads every row back in ID order; C01 is gone, so the rename
        ' changed the stored row instead of adding another.
        Assert.Equal("C02,C03,C04", String.Join(",", (New Customer).CreateDataSet().Tables(0).Rows.Cast(Of DataRow).Select(Function(x) CStr(x("CustomerID")))))

        ' With an empty prefix the next ID follows the highest stored one, C04 to C05; a prefix
        ' with no rows yet starts at 1, padded to eight characters.
        Assert.Equal("C05", c.AddCustomerID(""))
        Assert.Equal("X0000001", c.AddCustomerID("X"))
        ' The Check methods return False when the value is already taken; 12345678 is still held
        ' because the C03 row kept C01's InvoiceNo through the rename.
        Assert.False(c.CheckCustomerID("C03"))
        Assert.True(c.CheckCustomerID("C09"))
        Assert.False(c.CheckCustomerUnifyNo("12345678"))
    End Sub

    <Fact>
    Public Sub DuplicateCustomerIDIsRefusedWithItsReason()
        Reset()
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('C01')")
        Dim c As New Customer
        Dim ds As DataSet = c.CreateDataSet()
        Dim r As DataRow = ds.Tables(0).NewRow()
        r("CustomerID") = "C01"
        ds.Tables(0).Rows.Add(r)
        ' A second C01 makes UpdateData return False rather than throw, and GetMessage(True)
        ' yields exactly the duplicate-ID text.
        Assert.False(Save(c, ds))
        Assert.Equal("資料代號重複,無法存檔!!", c.GetMessage(True))
    End Sub

    <Fact>
    Public Sub ProductSaveNextIDAndStock()
        Reset()
        Db.Exec("INSERT INTO Product(ProductID, ProductName, Unit) VALUES ('A01', '螺絲', '個') " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, PurchaseProperty) VALUES ('B1', '2024/1/5', '1') INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity) VALUES ('B1', 1, 'A01', 10) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, PurchaseProperty) VALUES ('B2', '2024/1/8', '2') INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity) VALUES ('B2', 1, 'A01', 2) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, PurchaseProperty) VALUES ('B4', '2024/3/1', '4') INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity) VALUES ('B4', 1, 'A01', 1) " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, DeliveryProperty) VALUES ('D1', '2024/2/1', '1') INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID, SalesQuantity) VALUES ('D1', 1, 'A01', 3) " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, DeliveryProperty) VALUES ('D2', '2024/2/2', '2') INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID, SalesQuantity) VALUES ('D2', 1, 'A01', 1)")
        ' A one-character name filter still finds A01, so names match on part of the text.
        Dim p As New Product With {.ProductName = "螺"}
        Dim ds As DataSet = p.CreateDataSet()
        Assert.Equal(1, ds.Tables("Product").Rows.Count)
        ' AddProductID returns the next ID with the name and unit of the product it follows: A01
        ' gives A02 with A01's name and unit.
        Assert.Equal(New String() {"A02", "螺絲", "個"}, p.AddProductID("A"))
        Assert.Equal("B000000001", p.AddProductID("B")(0))
        Dim r As DataRow = ds.Tables("Product").NewRow()
        r("ProductID") = "A02"
        r("ProductName") = "螺帽"
        ds.Tables("Product").Rows.Add(r)
        Assert.True(Save(p, ds), p.GetMessage(False))
        Assert.False(p.CheckProductID("A02"))
        ' UpdateLastQTY writes Quantity and LastPurchaseDate back to Product from the documents:
        ' 10 − 2 + 1 − 3 + 1 = 7.
        Assert.True(p.UpdateLastQTY())
        ' 10 bought, 2 returned, 1 more counted, 3 sold, 1 returned by the customer.
        Assert.Equal(7D, CDec(Db.Scalar("SELECT Quantity FROM Product WHERE ProductID = 'A01'")))
        ' The date is B2's 2024/1/8, not B4's later 2024/3/1, so a property-4 document does not
        ' count as a purchase here while a property-2 one does.
        Assert.Equal(#1/8/2024#, CDate(Db.Scalar("SELECT LastPurchaseDate FROM Product WHERE ProductID = 'A01'")))
    End Sub

    <Fact>
    Public Sub SalesManInsertRefreshesAndDeleteComparesColumns()
        Reset()
        Dim s As New SalesMan
        Assert.Equal("0001", s.AddSalesManID(""))
        Dim ds As DataSet = s.CreateDataSet()
        Dim r As DataRow = ds.Tables("SalesMan").NewRow()
        r("SalesManID") = "A99"
        r("ChineseName") = "陳"
        ds.Tables("SalesMan").Rows.Add(r)
        Assert.True(Save(s, ds), s.GetMessage(False))
        Assert.Equal("A990", s.AddSalesManID("A"))
        Assert.False(s.CheckSalesManID("A99"))

        ' Someone else changes the row; the delete that compares every column then finds nothing.
        s = New SalesMan
        ds = s.CreateDataSet()
        ' The row changes in the database after it was read, so its stored EMail no longer matches
        ' the value held in the DataSet.
        Db.Exec("UPDATE SalesMan SET EMail = 'z@y' WHERE SalesManID = 'A99'")
        ds.Tables(0).Rows(0).Delete()
        ' The failed delete makes UpdateData return False rather than throw, and the count shows
        ' the row is still there.
        Assert.False(Save(s, ds))
        Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM SalesMan")))
    End Sub

    <Fact>
    Public Sub SupplierAndBankSaveAndIDs()
        Reset()
        Dim s As New Supplier
        Dim ds As DataSet = s.CreateDataSet()
        Dim r As DataRow = ds.Tables("Supplier").NewRow()
        r("SupplierID") = "V001"
        r("SupplierAttribName") = "供應商"
        r("InvoiceNo") = "87654321"
        ds.Tables("Supplier").Rows.Add(r)
        Assert.True(Save(s, ds), s.GetMessage(False))
        Assert.Equal("V002", s.AddSupplierID("V"))
        Assert.False(s.CheckSupplierID("V001"))
        Assert.False(s.CheckSupplierUnifyNo("87654321"))
        ' The filter holds the first two of the name's three characters, so one row shows partial
        ' matching.
        Assert.Equal(1, New Supplier With {.SupplierAttribName = "供應"}.CreateDataSet().Tables(0).Rows.Count)

        Dim b As New Bank
        ds = b.CreateDataSet()
        r = ds.Tables("Bank").NewRow()
        r("BankID") = "004"
        r("BankName") = "臺灣銀行"
        ds.Tables("Bank").Rows.Add(r)
        Assert.True(Save(b, ds), b.GetMessage(False))
        Assert.Equal("005", b.AddBankID(""))
        Assert.False(b.CheckBankID("004"))
        ' A fresh read gives a row loaded from the database, so changing BankName makes the second
        ' save an update; the scalar reads the one Bank row's new name.
        ds = b.CreateDataSet()
        ds.Tables(0).Rows(0)("BankName") = "土地銀行"
        Assert.True(Save(b, ds))
        Assert.Equal("土地銀行", Db.Scalar("SELECT BankName FROM Bank"))
    End Sub

    <Fact>
    Public Sub ParametersUpdateAndFeedSetParameter()
        Db.Start()
        Dim m As New MidaToObj
        Assert.Equal("更新成功!!", m.UpdateSingleParameter("CompanyName", "大明公司"))
        Assert.Equal("更新失敗!!", m.UpdateSingleParameter("NoSuchName", "x"))
        Assert.Equal("大明公司", New SBPDAL.SetParameter().CompanyName)
    End Sub

    <Fact>
    Public Sub UtilityFormatsAndRounds()
        Dim u As New Utility
        Assert.Equal("2024/01/05", u.FormatDateString("2024/1/5"))
        ' 1.005 at two places rounds up to 1.01, while -2.5 with no places given goes to -2, not
        ' -3.
        Assert.Equal(1.01, u.RoundValue(1.005, 2))
        Assert.Equal(-2.0, u.RoundValue(-2.5))
    End Sub
End Class
