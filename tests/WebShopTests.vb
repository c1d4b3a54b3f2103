Imports System.Data.SqlClient
Imports MidaTo

''' <summary>
''' TL400 between this database and the web shop's (the stand-in script stubs/HyperWeb, loaded
''' into a second database on the SQL Server stand-in).
''' </summary>
Public Class WebShopTests
    ''' <summary>
    ''' A Shared field, so HyperWeb is created and loaded only on the first Shop() call of the run.
    ''' Later calls reuse the connection string.
    ''' </summary>
    Private Shared web As String

    ''' <summary>
    ''' Every call empties the shop's tables and the local tables through Db.Clear, then returns a
    ''' TL400 pointed at HyperWeb, so each test starts with no rows on either side.
    ''' </summary>
    Private Shared Function Shop() As TL400
        If web Is Nothing Then
            Db.Start()
            UI.Run(Sub()
                       Assert.True(Db.Helper().CreateDataBase(IO.Path.GetTempPath(), "HyperWeb"))
                       Assert.True(Db.Helper().AppendData("HyperWeb", "HyperWeb.sql"))
                   End Sub)
            ' Only InitialCatalog changes, so the same server and login reach the HyperWeb
            ' database.
            web = New SqlConnectionStringBuilder(Db.ConnectionString) With {.InitialCatalog = "HyperWeb"}.ConnectionString
        End If
        ' Detail tables are emptied before the tables they refer to (ChangeDetail, then
        ' ChangeMaster; Order_Detail, then Order; ProductINV, then Product). This keeps any
        ' foreign keys from rejecting the deletes.
        Db.Exec("DELETE FROM ChangeDetail DELETE FROM ChangeMaster DELETE FROM [Order_Detail] DELETE FROM [Order] DELETE FROM ProductINV DELETE FROM Product DELETE FROM ModelList DELETE FROM Model", web)
        Db.Clear()
        Return New TL400 With {.HyperWebString = web}
    End Function

    <Fact>
    Public Sub ListsOfTheWebShop()
        Dim t As TL400 = Shop()
        Db.Exec("INSERT INTO Model VALUES ('m/a', 2) INSERT INTO Model VALUES ('m/b', 1) INSERT INTO ModelList VALUES (1, '新品', 'm/a') INSERT INTO ModelList VALUES (2, '舊品', 'm/b') " &
             "INSERT INTO Product(itemno, item) VALUES ('H1', '茶杯') INSERT INTO ProductINV VALUES ('H1', '紅', 3) INSERT INTO ProductINV VALUES ('H1', '藍', 1)", web)
        Assert.Equal("新品", t.GetModelList().Tables(0).Rows(0)("pageTitle"))
        Assert.Equal(1, t.GetModelList().Tables(0).Rows.Count)
        Assert.Equal("H1" & Space(18) & "茶杯", t.GetProductID().Tables(0).Rows(0)("dbcFile"))
        Assert.Equal(2, t.GetItemSpec().Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ProductsGoToTheWebShopWithTheirSpecs()
        Dim t As TL400 = Shop()
        Db.Exec("INSERT INTO Product(ProductID, ProductName, Price, HProductID, HItemSpec) VALUES ('P1', '茶杯', 120, 'H1', '紅') " &
                "INSERT INTO Product(ProductID, ProductName, Price, HProductID, HItemSpec) VALUES ('P2', '茶杯', 120, 'H1', '藍') " &
                "INSERT INTO Product(ProductID, ProductName, Price, HProductID, HItemSpec) VALUES ('P3', '茶壺', 300, 'H2', '白') " &
                "INSERT INTO Product(ProductID, ProductName, Price) VALUES ('P4', '不上架', 1)")
        Assert.Equal(New Integer() {2, 3}, t.ShiftProduct())
        Assert.Equal(300, CInt(Db.Scalar("SELECT sell FROM Product WHERE itemno = 'H2'", web)))
        Assert.Equal(3, CInt(Db.Scalar("SELECT COUNT(*) FROM ProductINV", web)))
    End Sub

    <Fact>
    Public Sub PurchasesBecomeStockChangesOnce()
        Dim t As TL400 = Shop()
        Db.Exec("INSERT INTO Product(ProductID, ProductName, HProductID, HItemSpec) VALUES ('P1', '茶杯', 'H1', '紅') " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, PurchaseProperty) VALUES ('2024010501', '2024/1/5', '1') " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('2024010501', 1, 'P1', 6, 600)")
        Assert.Equal(1, t.ShiftPurchase())
        Assert.Equal(6, CInt(Db.Scalar("SELECT ChangeQuantity FROM ChangeDetail WHERE ProductID = 'H1' AND ItemSpec = '紅'", web)))
        Assert.Equal(0, t.ShiftPurchase())
        Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM ChangeDetail", web)))
    End Sub

    <Fact>
    Public Sub OrdersBecomeDeliveriesOnceWithANewCustomer()
        Dim t As TL400 = Shop()
        t.OrderBegDate = "2024/1/1"
        t.OrderEndDate = "2024/1/31"
        Db.Exec("INSERT INTO Product(ProductID, ProductName, HProductID, HItemSpec) VALUES ('P1', '茶杯', 'H1', '紅')")
        Db.Exec("INSERT INTO [Order] VALUES ('W0001', '2024/1/10', '12345678', '大華公司', '王先生', '02-1', '0912', '台北', 105, 100, 5, 'C') " &
             "INSERT INTO [Order_Detail] VALUES (1, 'W0001', 'H9', '綠', 10, 1) INSERT INTO [Order_Detail] VALUES (2, 'W0001', 'H1', '紅', 50, 2)", web)
        Assert.Equal(1, t.ShiftOrder())
        Assert.Equal("12345678", New DeliveryOrder().CreateDataSet().Tables("DeliveryMaster").Rows(0)("CustomerID"))
        Assert.Equal("大華公司", Db.Scalar("SELECT CustomerName FROM Customer"))
        Assert.Equal(100D, CDec(Db.Scalar("SELECT SalesAmount FROM DeliveryDetail WHERE ProductID = 'P1'")))
        Assert.Equal(0, t.ShiftOrder())
        Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM DeliveryMaster")))
    End Sub

    <Fact>
    Public Sub WebItemsBecomeProducts()
        Dim t As TL400 = Shop()
        Db.Exec("INSERT INTO Product(itemno, item, cost, sell) VALUES ('H1', '茶杯', 60, 120) INSERT INTO ProductINV VALUES ('H1', '紅', 3) INSERT INTO ProductINV VALUES ('H1', '藍', 1)", web)
        Assert.Equal(2, t.ShiftHyperWebItem())
        Assert.Equal("SYS0000001,SYS0000002", String.Join(",", New Product().CreateDataSet().Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ProductID")))))
        Assert.Equal(3D, CDec(Db.Scalar("SELECT Quantity FROM Product WHERE HItemSpec = '紅'")))
    End Sub
End Class
