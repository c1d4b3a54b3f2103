Imports MidaTo

''' <summary>
''' MidaTo's reports and the period closing on documents made here, with figures worked out by
''' hand: P1 bought 10 at 10 on 2024/1/5, 4 sold at 25 on 2024/2/10 to C1 (60 still owed), V1
''' owed 100 with 40 paid before February and 30 in it.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' The figures below are fixed for every report test: V1's AA01 (100, 40 paid) and AA02 (50,
    ''' nothing paid), C1's one delivery of 100 with 40 received, and the Advance, CreditBalance and
    ''' Prepaid values the closing test carries forward; P15 shares P1's prefix.
    ''' </summary>
    Private Shared Sub Documents()
        Db.Clear()
        Db.Exec("INSERT INTO SalesMan(SalesManID, ChineseName) VALUES ('S1', '王') " &
                "INSERT INTO Customer(CustomerID, CustomerAttribName, SalesManID, Advance, CreditBalance) VALUES ('C1', '甲', 'S1', 30, -20) " &
                "INSERT INTO Supplier(SupplierID, SupplierAttribName, InvoiceNo, Prepaid) VALUES ('V1', '乙', '87654321', 50) " &
                "INSERT INTO Product(ProductID, ProductName, Unit) VALUES ('P1', '螺絲', '個') INSERT INTO Product(ProductID, ProductName, Unit) VALUES ('P15', '螺帽', '個') " &
                "INSERT INTO Bank(BankID, BankName) VALUES ('004', '臺銀') " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, PurchaseProperty, InvoiceNo, InvoiceDate, AccountPayable, Paid) VALUES ('2024010501', '2024/1/5', 'V1', '1', 'AA01', '2024/1/5', 100, 40) " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('2024010501', 1, 'P1', 10, 100) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, PurchaseProperty, InvoiceNo, InvoiceDate, AccountPayable, Paid) VALUES ('2024020301', '2024/2/3', 'V1', '1', 'AA02', '2024/2/3', 50, 0) " &
                "INSERT INTO AccountPayableMaster(PaymentID, PayDate, SupplierID, PayAmount, TotalBalance) VALUES ('Y1', '2024/1/20', 'V1', 40, 40) " &
                "INSERT INTO AccountPayableMaster(PaymentID, PayDate, SupplierID, PayAmount, TotalBalance) VALUES ('Y2', '2024/2/20', 'V1', 30, 30) " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID, SalesManID, DeliveryProperty, InvoiceDate, Amount, AccountReceivable, Received) VALUES ('2024021001', '2024/2/10', 'C1', 'S1', '1', '2024/2/10', 100, 100, 40) " &
                "INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID, SalesQuantity, SalesUnitPrice, SalesAmount) VALUES ('2024021001', 1, 'P1', 4, 25, 100) " &
                "INSERT INTO AccountReceivableMaster(ReceiveID, ReceiveDate, CustomerID, ReceiveAmount, TotalBalance) VALUES ('R1', '2024/2/15', 'C1', 40, 40) " &
                "INSERT INTO AccountReceivableDetail(ReceiveID, DeliveryID, Balance) VALUES ('R1', '2024021001', 40)")
    End Sub

    <Fact>
    Public Sub AdjustmentReports()
        Documents()
        ' A1 adjusts P1, and a property-4 purchase holds a -1 line for P1 with SEQ 0.
        Db.Exec("INSERT INTO AdjustMaster(AdjustNo, AdjustDate) VALUES ('A1', '2024/3/1') INSERT INTO AdjustDetail(AdjustNo, ProductID, FinalQTY, AdjustQTY) VALUES ('A1', 'P1', 6, 5) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, PurchaseProperty) VALUES ('2024030101', '2024/3/1', '4') INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity) VALUES ('2024030101', 0, 'P1', -1)")
        ' AD102 looks up the product, so ProductName appears on the adjustment rows.
        Dim t As DataTable = New ADReport With {.AdjustNo = "A1"}.CreateDataSet("AD102").Tables("AdjustMaster")
        Assert.Equal("螺絲", t.Rows(0)("ProductName"))
        Dim p As DataTable = New ADReport With {.BegDate = "", .EndDate = ""}.CreateDataSet("AD210").Tables("PurchaseMaster")
        ' Empty BegDate and EndDate set no date limit; Single() throws on more than one row, so
        ' this proves AD210 keeps only the property-4 line and leaves out the property-1 purchase.
        Assert.Equal(-1D, CDec(p.Rows.Cast(Of DataRow).Single()("PurchaseQuantity")))
    End Sub

    <Fact>
    Public Sub PayableReportsAndBalance()
        Documents()
        Dim ap As New APReport With {.BegDate = "2024/2/1", .EndDate = "2024/2/29"}
        ' February: beginning 60 is AA01's 100 less 40 paid in January, period 50 is AA02, pay 30
        ' is Y2, and balance 60 + 50 − 30 = 80.
        Dim r As DataRow = ap.CreateDsAP230().Tables("AP230").Rows(0)
        Assert.Equal(New Decimal() {60, 50, 30, 80}, New Decimal() {CDec(r("APBeginning")), CDec(r("APPeriod")), CDec(r("APPay")), CDec(r("APBalance"))})
        ' A second call on the same object gives the same balance, so calls do not add onto the
        ' first result.
        Assert.Equal(80D, CDec(ap.CreateDsAP230().Tables("AP230").Rows(0)("APBalance")))
        Assert.Equal(1, New APReport With {.BegDate = "2024/2/1", .EndDate = "2024/2/29"}.CreateDataSet("AP210").Tables("AP210").Rows.Count)
        ' With no purchase-date limits, UnPaid keeps both purchases, since each still has an
        ' amount owed: 100 − 40 and 50 − 0.
        Assert.Equal(2, New APReport With {.UnPaid = True, .BegPurchaseDate = "", .EndPurchaseDate = ""}.CreateDataSet("AP220").Tables("PurchaseMaster").Rows.Count)
        Assert.Equal(1, New APReport With {.SupplierName = "乙"}.CreateDataSet("AP240").Tables("AP240").Rows.Count)
        Db.Exec("UPDATE Supplier SET SupplierAttribName = '乙一二三四五六七八九'")
        Assert.Equal(1, New APReport With {.SupplierName = "乙一二三四五六七八"}.CreateDataSet("AP240").Tables("AP240").Rows.Count)
        ' V0 has only an opening balance, so its row is added after the others.
        Db.Exec("INSERT INTO Supplier(SupplierID) VALUES ('V0') INSERT INTO Supplier(SupplierID, SupplierAttribName) VALUES ('V2', '丁') " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, AccountPayable, Paid) VALUES ('B0', '2024/1/8', 'V0', 7, 0) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, AccountPayable, Paid) VALUES ('B2', '2024/1/9', 'V2', 9, 0) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, AccountPayable, Paid) VALUES ('B3', '2024/2/9', 'V2', 1, 0)")
        ' B3 is dated in February, so V2's beginning is B2's 9 alone; V1's 60 is AA01 less its
        ' payment.
        Dim begging As DataTable = New APReport With {.BegDate = "2024/2/1", .EndDate = "2024/2/29"}.CreateDsAP280().Tables("AP280")
        Assert.Equal("V1=60,V2=9,V0=7", String.Join(",", begging.Rows.Cast(Of DataRow).Select(Function(x) x("SupplierID") & "=" & CInt(x("APBegging")))))
    End Sub

    <Fact>
    Public Sub ReceivableReportsBalanceAndAging()
        Documents()
        Dim february As New ARReport With {.BegDate = "2024/2/1", .EndDate = "2024/2/29"}
        Dim r As DataRow = february.CreateDsAR230().Tables("AR230").Rows(0)
        ' The delivery falls in February, so the beginning is 0; 100 billed, 40 received, 60 left.
        Assert.Equal(New Decimal() {0, 100, 40, 60}, New Decimal() {CDec(r("ARBeginning")), CDec(r("ARPeriod")), CDec(r("ARReceive")), CDec(r("ARBalance"))})
        Assert.Equal(60D, CDec(february.CreateDsAR230().Tables("AR230").Rows(0)("ARBalance")))
        Dim april As New ARReport With {.Year = "2024", .Month = "4"}
        Dim aging As DataRow = april.CreateDsAR250().Tables("AR250").Rows(0)
        ' For April 2024 the 60 owed on the 2024/2/10 delivery lands only in AR6190, and ARBalance
        ' equals the sum of the five columns.
        Assert.Equal(New Decimal() {0, 0, 60, 0, 0, 60}, New Decimal() {CDec(aging("AR0030")), CDec(aging("AR3160")), CDec(aging("AR6190")), CDec(aging("AR9120")), CDec(aging("AR1200")), CDec(aging("ARBalance"))})
        Assert.Equal(60D, CDec(april.CreateDsAR250().Tables("AR250").Rows(0)("ARBalance")))
        Dim ar As New ARReport With {.BegDate = "", .EndDate = ""}
        Assert.Equal(1, ar.CreateDataSet("AR210").Tables("AR210").Rows.Count)
        Dim lines As DataTable = New ARReport With {.BegDeliveryDate = "", .EndDeliveryDate = "", .UnReceive = True}.CreateDataSet("AR221").Tables("AR221")
        ' Single() proves AR221 with UnReceive lists exactly one line, the delivery's P1, and the
        ' table carries a Notes column.
        Assert.Equal("P1", lines.Rows.Cast(Of DataRow).Single()("ProductID"))
        Assert.True(lines.Columns.Contains("Notes"))
        Assert.Equal(1, New ARReport().CreateDataSet("AR240").Tables("AR240").Rows.Count)
        Assert.Equal(20D, CDec(New ARReport().CreateDsAR290().Tables("AR290").Rows(0)("AboveAMT")))
        ' C2 has no short name and an opening balance from January.
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('C2') INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID, AccountReceivable, Received) VALUES ('D0', '2024/1/9', 'C2', 8, 0)")
        Dim daily As DataTable = New ARReport With {.BegDate = "2024/2/1", .EndDate = "2024/2/29"}.CreateDsAR280().Tables("AR280")
        ' AR280 is read with Select by ID, so the check holds wherever C2's row is placed.
        Assert.Equal(8D, CDec(daily.Select("CustomerID = 'C2'")(0)("ARBegging")))
    End Sub

    <Fact>
    Public Sub MasterDataListsWithPrefixEndID()
        Documents()
        Dim ba As New BAReport With {.EndID = "P1"}
        ' EndID P1 returns P1 and P15, so product lists also take IDs that begin with the end ID.
        Assert.Equal(2, ba.CreateDataSet("BA240").Tables("Product").Rows.Count)
        ' BA220 brings the salesman's ChineseName onto the customer row.
        Assert.Equal("王", New BAReport().CreateDataSet("BA220").Tables("Customer").Rows(0)("ChineseName"))
        Assert.Equal(1, New BAReport().CreateDataSet("BA210").Tables("SalesMan").Rows.Count)
        ' UnifyNo filters suppliers on InvoiceNo, the column seeded with 87654321.
        Assert.Equal(1, New BAReport With {.UnifyNo = "87654321"}.CreateDataSet("BA230").Tables("Supplier").Rows.Count)
        Assert.Equal(1, New BAReport().CreateDataSet("BA250").Tables("Bank").Rows.Count)
        ' A server that cannot be reached is an error, not an empty list.
        Dim config As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(config, "<configuration><appSettings><add key=""ConnectSQLString"" value=""server=127.0.0.1,1;uid=sa;Connect Timeout=2"" /></appSettings></configuration>")
        ' A new AppDomain gets its own config file, so only it sees this ConnectSQLString; port 1
        ' on the loopback address and a two-second timeout make the failure quick.
        Dim unreachable As AppDomain = AppDomain.CreateDomain("unreachable", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = config})
        ' SqlException crosses back from the other domain to the DoCallBack caller, where
        ' Assert.Throws sees it.
        Assert.Throws(Of SqlClient.SqlException)(Sub() unreachable.DoCallBack(AddressOf BankListFromTheSetServer))
        AppDomain.Unload(unreachable)
        IO.File.Delete(config)
    End Sub

    Private Shared Sub BankListFromTheSetServer()
        ' Shared, so DoCallBack's CrossAppDomainDelegate has no instance to carry into the other
        ' domain.
        Call New BAReport().CreateDataSet("BA250")
    End Sub

    <Fact>
    Public Sub StockCostAndProfit()
        Documents()
        ' 2 returned to V1, 2 bought at 12.5, 1 returned by C1: the stock is 10 - 2 + 2 - 4 + 1, at
        ' February's average cost 12.5.
        Db.Exec("INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, PurchaseProperty) VALUES ('2024020501', '2024/2/5', 'V1', '2') " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('2024020501', 1, 'P1', 2, 20) " &
                "INSERT INTO PurchaseMaster(PurchaseID, PurchaseDate, SupplierID, PurchaseProperty) VALUES ('2024020601', '2024/2/6', 'V1', '1') " &
                "INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('2024020601', 1, 'P1', 2, 25) " &
                "INSERT INTO DeliveryMaster(DeliveryID, DeliveryDate, CustomerID, DeliveryProperty) VALUES ('2024021201', '2024/2/12', 'C1', '2') " &
                "INSERT INTO DeliveryDetail(DeliveryID, SEQ, ProductID, SalesQuantity, SalesAmount) VALUES ('2024021201', 1, 'P1', 1, 25)")
        Dim cs As New CSReport With {.BegDate = "2024/2/1", .EndDate = "2024/2/29"}
        Dim stock As DataRow = cs.CreateDataset("CS210").Tables("CostData").Rows(0)
        Assert.Equal(7D, CDec(stock("QTY")))
        ' Cost is the 7 in stock at 12.5 each: 87.5.
        Assert.Equal(87.5D, CDec(stock("Cost")))
        Dim profits As DataSet = cs.CreateDataset("CS230")
        Dim profit As DataRow = profits.Tables("sp_CostProfit").Rows(0)
        ' February sold 4 and took 1 back: 3 units and 100 − 25 = 75; cost 3 × 12.5 = 37.5; profit
        ' 75 − 37.5 = 37.5.
        Assert.Equal(New Decimal() {3, 75, 37.5D, 37.5D}, New Decimal() {CDec(profit("SumQTY")), CDec(profit("SumSaleAMT")), CDec(profit("SumAvgCost")), CDec(profit("Profit"))})
        ' Merging into the typed dsCS230 throws if a column of the result clashes with that
        ' DataSet's schema.
        Call New dsCS230().Merge(profits)
        ' CS220's EndQTY and CS240's Profit agree with CS210 and CS230.
        Assert.Equal(7D, CDec(cs.CreateDataset("CS220").Tables("CostLedger").Rows(0)("EndQTY")))
        Assert.Equal(37.5D, CDec(cs.CreateDataset("CS240").Tables("CostCalProfit").Rows(0)("Profit")))
    End Sub

    <Fact>
    Public Sub SalesReports()
        Documents()
        ' Each DL report below still returns the delivery though its InvoiceDate is NULL.
        Db.Exec("UPDATE DeliveryMaster SET InvoiceDate = NULL")
        Dim dl As New DeliveryReport With {.BegDate = "", .EndDate = ""}
        Assert.Equal("螺絲", dl.CreateDataSet("DL210").Tables("DeliveryMaster").Rows(0)("ProductName"))
        Assert.Equal(4D, CDec(dl.CreateDataSet("DL220").Tables("DL220").Rows(0)("SAQty")))
        Assert.Equal(100D, CDec(dl.CreateDataSet("DL230").Tables("DL230").Rows(0)("SalesAmount")))
        Assert.Equal(1, dl.CreateDataSet("DL240").Tables("DeliveryMaster").Rows.Count)
        ' An unknown report name raises an exception instead of returning an empty DataSet.
        Assert.ThrowsAny(Of Exception)(Function() dl.CreateDataSet("DL999"))
        ' A name filter of nine characters still matches within the ten-character name.
        Db.Exec("UPDATE Customer SET CustomerAttribName = '甲乙丙丁戊己庚辛壬癸'")
        Dim name As String = "甲乙丙丁戊己庚辛壬"
        Assert.Equal(1, New DeliveryReport With {.BegDate = "", .EndDate = "", .CustomerName = name}.CreateDataSet("DL210").Tables("DeliveryMaster").Rows.Count)
        ' The same filter also finds the row through DeliveryOrder and AccountReceiveable.
        Assert.Equal(1, New DeliveryOrder With {.CustomerName = name}.CreateDataSet().Tables("DeliveryMaster").Rows.Count)
        Assert.Equal(1, New AccountReceiveable With {.CustomerName = name}.CreateDataSet().Tables("AccountReceivableMaster").Rows.Count)
    End Sub

    <Fact>
    Public Sub PurchaseReportsWithInvoiceRange()
        Documents()
        ' InvoiceDate is NULL everywhere and the dates are empty, so the invoice-number range
        ' picks the rows.
        Db.Exec("UPDATE PurchaseMaster SET InvoiceDate = NULL")
        Dim pr As New PurchaseReport With {.BegDate = "", .EndDate = "", .BegInv = "AA02", .EndInv = "AA02"}
        ' AA02 has a master row but no detail lines, and the report returns nothing for it.
        Assert.Equal(0, pr.CreateDataSet("PurchaseReport").Tables("PurchaseMaster").Rows.Count)
        pr = New PurchaseReport With {.BegDate = "", .EndDate = "", .BegInv = "AA01", .EndInv = "AA01"}
        ' AA01's row carries the supplier's SupplierAttribName.
        Assert.Equal("乙", pr.CreateDataSet("PurchaseReport").Tables("PurchaseMaster").Rows(0)("SupplierAttribName"))
        pr = New PurchaseReport With {.BegDate = "", .EndDate = ""}
        Assert.Equal(1, pr.CreateDataSet("PurchaseBook").Tables("PurchaseMaster").Rows.Count)
        ' PR220 totals the one detail line's 10 units; PR230 its 100.
        Assert.Equal(10D, CDec(pr.CreateDataSet("PR220").Tables("PR220").Rows(0)("PAQty")))
        Assert.Equal(100D, CDec(pr.CreateDataSet("PR230").Tables("PR230").Rows(0)("PurchaseAmount")))
        ' PR240 lists both purchase masters, AA02 included though it has no lines.
        Assert.Equal(2, pr.CreateDataSet("PR240").Tables("PurchaseMaster").Rows.Count)
    End Sub

    <Fact>
    Public Sub UsersAndTheirRights()
        ' Rights rows go before the users and programs they name; the inserts list no columns, so
        ' values follow each table's column order.
        Db.Exec("DELETE FROM UserAuthority DELETE FROM Users DELETE FROM Programs DELETE FROM Modules " &
                "INSERT INTO Users VALUES ('U1', '林', 'x') INSERT INTO Modules VALUES ('AR', '應收') INSERT INTO Programs VALUES ('AR210', '收款表') INSERT INTO UserAuthority VALUES ('U1', 'AR210', 1)")
        Assert.Equal(1, New SYReport().CreateDataSet("SY210").Tables("Users").Rows.Count)
        ' With one module and one program, the right's row carries the module's name.
        Assert.Equal("應收", New SYReport().CreateDataSet("SY230").Tables("UserAuthority").Rows(0)("ModuleName"))
    End Sub

    <Fact>
    Public Sub ClosingCarriesStockPrepaymentsAndAdvancesForward()
        ' Whichever side is closed, the stock stays what it was.
        Dim stock = Function() CDec(New CSReport With {.EndDate = "2024/12/31"}.CreateDataset("CS210").Tables("CostData").Rows(0)("QTY"))
        ' Documents reseeds for each type; type 1 runs last, so the checks after the loop read its
        ' closing's output.
        For Each type As String In New String() {"2", "3", "1"}
            Documents()
            ' AA02 gets a line of 4 for 49, so February's purchases cost 49 / 4 = 12.25 each.
            Db.Exec("INSERT INTO PurchaseDetail(PurchaseID, SEQ, ProductID, PurchaseQuantity, PurchaseAmount) VALUES ('2024020301', 1, 'P1', 4, 49)")
            Dim before As Decimal = stock()
            Dim closing As New CSAccounting With {.EndDate = "2024/12/31", .AccountType = type, .AvgCostType = "0"}
            ' An empty string is the success result.
            Assert.Equal("", closing.CreateDataset())
            Assert.Equal(before, stock())
        Next
        ' The closing writes an opening purchase numbered 2024BG01, the first row PurchaseOrder
        ' reads.
        Assert.Equal("2024BG01", New PurchaseOrder().CreateDataSet().Tables("PurchaseMaster").Rows(0)("PurchaseID"))
        ' 10 left at February's average cost 12.25: 122.5, stored in decimal(13,0) as 123.
        Assert.Equal(10D, CDec(Db.Scalar("SELECT PurchaseQuantity FROM PurchaseDetail")))
        Assert.Equal(123D, CDec(Db.Scalar("SELECT PurchaseAmount FROM PurchaseDetail")))
        Assert.Equal(12.25D, CDec(Db.Scalar("SELECT PurchaseUnitPrice FROM PurchaseDetail")))
        ' The closing leaves no deliveries behind.
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM DeliveryMaster")))
        ' V1's Prepaid 50 and C1's Advance 30 reappear on opening payment and receipt rows under
        ' the same 2024BG01 ID.
        Assert.Equal(50D, CDec(Db.Scalar("SELECT Prepaid FROM AccountPayableMaster WHERE PaymentID = '2024BG01'")))
        Assert.Equal(30D, CDec(Db.Scalar("SELECT Advance FROM AccountReceivableMaster WHERE ReceiveID = '2024BG01'")))
    End Sub
End Class
