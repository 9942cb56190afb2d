Imports System.IO

''' <summary>
''' What loading the shop sets, alone or in the web-service load, and what reads it: sale modes,
''' PMS pay types, return products, product names by language and cash change.
''' </summary>
Public Class ShopTests
    Implements IClassFixture(Of TestDatabase)

    ''' <summary>
    ''' Shared database fixture that xUnit passes to every test of the class.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    <Fact>
    Public Sub ShopLoadsItsRowSaleModesPropertiesAndSessionDate()
        ' The fixture loads shop 11. The values below are what that load leaves in clsUtilData's
        ' static fields.
        db.LoadShop()
        Assert.Equal(11, clsUtilData.POSShopID)
        Assert.Equal("Main Street", clsUtilData.POSShopProperty("ProductLevelName"))
        Assert.Equal(7D, clsUtilData.POSShopVAT)
        Assert.Equal(10D, clsUtilData.POSServiceCharge)
        Assert.Equal(22, clsUtilData.POSShopCloseTime.Hour)
        Assert.Equal(21, clsUtilData.POSInvID)
        Assert.Equal(New Date(2026, 1, 5), clsUtilData.POSCurrentDate)
        Assert.Equal(1, clsUtilData.POSShopSaleModeProperty.Rows.Count)
        Assert.Equal(0, clsUtilData.POSKDSSaleModeProperty.Rows.Count)
        ' Four program properties are loaded. Property 57 has value 1 and property 62 gives 0.
        Assert.Equal(4, clsUtilData.POSProgramPropertyList.Count)
        Assert.Equal(1, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 57, 0))
        Assert.Equal(0, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 62, 0))
        ' Each field table must have exactly one row for the named field.
        Assert.Equal(1, clsUtilData.dtProductField.Select("Field = 'ProductName'").Length)
        Assert.Equal(1, clsUtilData.dtOrderTransactionField.Select("Field = 'TableID'").Length)
        Assert.NotNull(clsUtilData.dtHistoryOfMoveTableField)
        Assert.False(clsUtilData.POSHasRewardPoint)
        Assert.False(clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData)
        Assert.True(clsUtilData.HasTelralixStockReport())

        ' Loading shop 12 for computer 3 returns False, and POSShopID is still 11 afterwards.
        Assert.False(clsUtilData.SetShopPropertyAndOperateTimeVAT(db.DBUtil, db.Conn, 12, 3))
        Assert.Equal(11, clsUtilData.POSShopID)
    End Sub

    <Fact>
    Public Sub SaleModeChangesTheLiveValuesAndModeOneRestoresTheDefaults()
        db.LoadShop()
        ' Sale mode 2 overrides values in the computer row, the service charge, the main row and
        ' the program property list.
        clsUtilData.SetAllPropertyBySaleMode(2)
        Assert.Equal(0, clsUtilData.POSComputerProperty("PrintToKitchen"))
        ' Pay types are kept as a list wrapped in commas, and mode 2 adds pay type 2.
        Assert.Equal(",1,2,", clsUtilData.POSComputerProperty("PayTypeAvailable"))
        Assert.Equal(0D, clsUtilData.POSServiceCharge)
        Assert.Equal(1, clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid"))
        Assert.Equal(3, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 57, 0))
        Assert.Equal("Kitchen", pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 44, ""))

        ' Mode 1 brings back the loaded values, including the service charge of 10 and property 57
        ' = 1.
        clsUtilData.SetAllPropertyBySaleMode(1)
        Assert.Equal(1, clsUtilData.POSComputerProperty("PrintToKitchen"))
        Assert.Equal(",1,", clsUtilData.POSComputerProperty("PayTypeAvailable"))
        Assert.Equal(10D, clsUtilData.POSServiceCharge)
        Assert.Equal(0, clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid"))
        Assert.Equal(1, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 57, 0))
        Assert.Equal(1, clsUtilData.POSShopProperty("PrintBillDetailBeforeCheckBill"))
    End Sub

    <Fact>
    Public Sub PMSChecksReadThePayTypesLoadedWithTheShop()
        ' PMS_PaymentToPMSSystem has no shop column. PMSCMC_PaymentMapping has one row for shop 11
        ' and one for shop 12.
        db.Exec("DELETE FROM PMS_PaymentToPMSSystem; DELETE FROM PMSCMC_PaymentMapping;
            INSERT INTO PMS_PaymentToPMSSystem (PayTypeID, IsChargeToRoom) VALUES (5, 1), (6, 0);
            INSERT INTO PMSCMC_PaymentMapping (ProductLevelID, PayTypeID, IsChargeToRoom) VALUES (11, 7, 2), (12, 8, 1);")
        db.LoadShop()
        ' 1120 is answered True even though neither table has a row for it.
        Assert.True(clsUtilData.PMS_IsPaymentChargeToRoom(1120))
        Assert.True(clsUtilData.PMS_IsPaymentChargeToRoom(5))
        ' Pay type 6 has IsChargeToRoom 0 and pay type 9 has no row, so both give False.
        Assert.False(clsUtilData.PMS_IsPaymentChargeToRoom(6))
        Assert.False(clsUtilData.PMS_IsPaymentChargeToRoom(9))
        ' 1130 gives 1 without a mapping row. Other pay types give the stored IsChargeToRoom of
        ' shop 11's row, so pay type 8, mapped only for shop 12, gives 0.
        Assert.Equal(1, clsUtilData.CMCPMS_IsPaymentChargeToRoom(1130))
        Assert.Equal(2, clsUtilData.CMCPMS_IsPaymentChargeToRoom(7))
        Assert.Equal(0, clsUtilData.CMCPMS_IsPaymentChargeToRoom(8))
    End Sub

    <Fact>
    Public Sub ReturnProductIsLookedUpInTheLoadedShop()
        db.Exec("DELETE FROM ProductGroup; DELETE FROM ProductDept; DELETE FROM Products;
            INSERT INTO ProductGroup (ProductGroupID, ProductLevelID) VALUES (1, 11), (4, 12);
            INSERT INTO ProductDept (ProductDeptID, ProductGroupID) VALUES (2, 1), (5, 4);
            INSERT INTO Products (ProductID, ProductDeptID, Deleted, CanReturnProduct) VALUES (3, 2, 0, 0), (6, 5, 0, 1);")
        db.LoadShop()
        ' Product 3 belongs to shop 11 through its department and group, and it cannot be
        ' returned. Product 6 can be returned but belongs to shop 12.
        Assert.False(clsUtilData.HasReturnProductInShop(db.DBUtil, db.Conn))
        db.Exec("UPDATE Products SET CanReturnProduct = 1 WHERE ProductID = 3;")
        ' The lookup reads the table at call time, so the update made after LoadShop is seen.
        Assert.True(clsUtilData.HasReturnProductInShop(db.DBUtil, db.Conn))
    End Sub

    <Fact>
    Public Sub ProductNamesFollowALanguageThatHasItsOwnColumn()
        ' The Products table gains a ProductName3 column, and the Finally block drops it again so
        ' other tests see the table as before.
        db.Exec("DELETE FROM Products; DELETE FROM ProductGroup;
            ALTER TABLE Products ADD COLUMN ProductName3 VARCHAR(100) NULL;
            INSERT INTO Products (ProductID, ProductName, ProductName3) VALUES (3, 'Rice', 'Reis'), (4, 'Tea', NULL);
            INSERT INTO ProductGroup (ProductGroupID, ProductGroupName) VALUES (1, 'Food');")
        Try
            db.LoadShop()
            clsUtilData.POSSwitchProductNameInFront = True
            POSLanguageFunction.POSLangID = 3
            ' Language 3 has its own ProductName3 column, so the product name language is 3.
            ' ProductGroup has no such column, so its language is 0.
            Assert.Equal(3, clsUtilData.GetCurrentLangIDForProductName())
            Assert.Equal(0, clsUtilData.GetCurrentLangIDForProductGroupName())
            Assert.Equal("Reis", clsUtilData.GetProductNameBaseOnCurrentLanguageID(db.DBUtil, db.Conn, clsUtilData.CurrentLangIDFor.ProductName, 3, "Rice"))
            ' The NULL ProductName3 of product 4 falls back to the name passed in.
            Assert.Equal("Tea", clsUtilData.GetProductNameBaseOnCurrentLanguageID(db.DBUtil, db.Conn, clsUtilData.CurrentLangIDFor.ProductName, 4, "Tea"))
            ' With language 0 for groups, the passed name is returned.
            Assert.Equal("Food", clsUtilData.GetProductNameBaseOnCurrentLanguageID(db.DBUtil, db.Conn, clsUtilData.CurrentLangIDFor.ProductGroup, 1, "Food"))

            Dim dtProducts As DataTable = db.DBUtil.List("Select * From Products Order By ProductID", db.Conn)
            ' SetProductNameBaseOnCurrentLanguageID overwrites the ProductName column of the table
            ' given, with the same fallback for NULL values.
            clsUtilData.SetProductNameBaseOnCurrentLanguageID(clsUtilData.CurrentLangIDFor.ProductName, dtProducts)
            Assert.Equal("Reis", dtProducts.Rows(0)("ProductName"))
            Assert.Equal("Tea", dtProducts.Rows(1)("ProductName"))

            POSLanguageFunction.POSLangID = 2
            ' Language 2 has no ProductName2 column, so the product name language is 0.
            Assert.Equal(0, clsUtilData.GetCurrentLangIDForProductName())
        Finally
            ' The switch is static, so it is set back for later tests.
            clsUtilData.POSSwitchProductNameInFront = False
            db.Exec("ALTER TABLE Products DROP COLUMN ProductName3;")
        End Try
    End Sub

    <Fact>
    Public Sub CashChangeSplitsIntoTheMainAndTheSubCurrency()
        db.LoadShop()
        ' The currency rows are written after LoadShop.
        db.Exec("DELETE FROM Currency; DELETE FROM ExchangeRate;
            INSERT INTO Currency (CurrencyID, CurrencyShortName, CashChange_MainCurrencyID, CashChange_SubCurrencyID, CashChange_SubCurrencyForAmountLessThan)
              VALUES (1, 'THB', 1, 2, 20), (2, 'USD', 0, 0, 0);
            INSERT INTO ExchangeRate (ShopID, ExchangeDate, MainCurrencyID, CurrencyID, ExchangeRate, MainCurrencyRatio)
              VALUES (11, '2026-01-05', 1, 1, 1, 1), (11, '2026-01-05', 1, 2, 35, 1);")
        ' Currency data is read at LoadShop, so the list stays empty until the shop is loaded
        ' again below.
        Assert.Empty(clsUtilData.CreateCashChangeByCurrenyList(db.DBUtil, db.Conn, 137, 0))
        db.LoadShop()

        ' The split follows currency 1's settings, main currency 1 with currency 2 for the part
        ' below 20. So 137 gives 120 THB, and the 17 left goes to USD.
        Dim cashChange As List(Of Data_CashChangeByCurrency) = clsUtilData.CreateCashChangeByCurrenyList(db.DBUtil, db.Conn, 137, 0)
        Assert.Equal(2, cashChange.Count)
        Assert.Equal("THB", cashChange(0).CurrencyShortName)
        Assert.Equal(120D, cashChange(0).CashChangeAmount)
        Assert.Equal(2, cashChange(1).CurrencyID)
        ' 17 / 35 ≈ 0.48571, compared to four places.
        Assert.Equal(0.4857D, Math.Round(cashChange(1).CashChangeAmount, 4))
        ' Currency 2 has cash-change IDs of 0, so no list is built.
        Assert.Empty(clsUtilData.CreateCashChangeByCurrenyList(db.DBUtil, db.Conn, 137, 2))
    End Sub

    <Fact>
    Public Sub CashChangeIsExactAndKeepsWhatTheSubCurrencyCannotTake()
        db.Exec("DELETE FROM Currency; DELETE FROM ExchangeRate;
            INSERT INTO Currency (CurrencyID, CurrencyShortName, CashChange_MainCurrencyID, CashChange_SubCurrencyID, CashChange_SubCurrencyForAmountLessThan)
              VALUES (1, 'THB', 1, 2, 20), (2, 'USD', 0, 0, 0), (3, 'MYR', 0, 0, 0), (4, 'PAY', 3, 1, 5), (5, 'PAY', 1, 6, 20), (7, 'PAY', 8, 1, 5), (8, NULL, 0, 0, 0);
            INSERT INTO ExchangeRate (ShopID, ExchangeDate, MainCurrencyID, CurrencyID, ExchangeRate)
              VALUES (11, '2026-01-05', 1, 1, 1), (11, '2026-01-05', 1, 2, 35), (11, '2026-01-05', 1, 3, 7.5), (11, '2026-01-05', 1, 8, 2);")
        ' Rows 4, 5 and 7 are the currencies passed last. The short name reported is that of the
        ' currency the change is paid in, not their own "PAY".
        db.LoadShop()

        ' 75 THB of change in MYR at 7.5, THB under 5 MYR: exactly 10 MYR.
        Dim cashChange As List(Of Data_CashChangeByCurrency) = clsUtilData.CreateCashChangeByCurrenyList(db.DBUtil, db.Conn, 75, 4)
        ' 75 / 7.5 = 10 leaves nothing for the 5-unit limit, so there is no THB entry.
        Assert.Equal(1, cashChange.Count)
        Assert.Equal("MYR", cashChange(0).CurrencyShortName)
        Assert.Equal(10D, cashChange(0).CashChangeAmount)

        ' The sub currency 6 has no rate: all the change stays in THB.
        cashChange = clsUtilData.CreateCashChangeByCurrenyList(db.DBUtil, db.Conn, 367.5D, 5)
        Assert.Equal(1, cashChange.Count)
        Assert.Equal(367.5D, cashChange(0).CashChangeAmount)

        ' The cash-change currency 8 has no short name.
        cashChange = clsUtilData.CreateCashChangeByCurrenyList(db.DBUtil, db.Conn, 30, 7)
        Assert.Equal(1, cashChange.Count)
        Assert.Equal(8, cashChange(0).CurrencyID)
        Assert.Equal("", cashChange(0).CurrencyShortName)
        ' 30 / 2 = 15 leaves nothing over for the THB sub currency.
        Assert.Equal(15D, cashChange(0).CashChangeAmount)
    End Sub

    <Fact>
    Public Sub ProductionProgramAndMyKitchenOverrideTheLoadedShop()
        ' A fresh profile holds FrontProgramType 1. The all-False load reads that type into the
        ' static program setting, which the test resets at its end.
        Dim profile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Dim xmlData As New AMS.Profile.Xml With {.Name = profile}
        xmlData.SetValue("DatabaseSetting", "FrontProgramType", "1")
        db.LoadShop()
        clsUtilData.InitailProgramFrontVariable(profile, False, False, False, False, False)
        ' The company setting is static and is reset to 0 at the end of the test.
        clsUtilData.POSMainSystemCompany = MainSystemForCompany.MyKitchen
        ' Reloading shop 11 for computer 3 returns True and applies the overrides checked below.
        Assert.True(clsUtilData.SetShopPropertyAndOperateTimeVAT(db.DBUtil, db.Conn, 11, 3))

        Assert.Equal(2, clsUtilData.POSComputerProperty("PrintToKitchen"))
        Assert.Equal(0, clsUtilData.POSShopProperty("HasBuffetFeature"))
        Assert.Equal(0, clsUtilData.POSShopProperty("HasCheckerSystem"))
        Assert.Equal(1, clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid"))
        Assert.Equal(0, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 46, 1))
        Assert.Equal(3, clsUtilData.POSShopProperty("PrintReferenceBarCodeInReceipt"))
        Assert.Equal(1, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 62, 0))

        ' A production program keeps its overrides in sale mode 1, which restores the defaults.
        clsUtilData.SetAllPropertyBySaleMode(1)
        ' Print to kitchen stays 2 and PrintBillDetailBeforeCheckBill stays 0 after mode 1.
        Assert.Equal(2, clsUtilData.POSComputerProperty("PrintToKitchen"))
        Assert.Equal(0, clsUtilData.POSShopProperty("PrintBillDetailBeforeCheckBill"))
        Assert.Equal(1, clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid"))
        Assert.Equal(0, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 46, 1))
        ' The default property list and the default shop row hold the overridden values too, so
        ' restoring from them in mode 1 keeps the overrides.
        Assert.Equal(1, pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSDefaultProgramPropertyList, 62, 0))
        Assert.Equal(3, clsUtilData.POSDefaultShopProperty("PrintReferenceBarCodeInReceipt"))
        ' Both static settings are put back so later tests load as the plain front program.
        clsUtilData.POSFrontProgramFor = clsUtilData.ProgramFor.FrontProgram
        clsUtilData.POSMainSystemCompany = 0
    End Sub

    <Fact>
    Public Sub WebServiceLoadsProfileMainComputerShopAndStaff()
        Dim profile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        db.LoadShop()
        ' The shop row is renamed after LoadShop, so the name below shows that the web-service
        ' load reads the shop again.
        db.Exec("DELETE FROM ProductLevel; INSERT INTO ProductLevel (ProductLevelID, ProductLevelName) VALUES (11, 'Web Shop');")
        ' The profile, shop 11, computer 3 and staff 8 are loaded in one call. The new profile
        ' gets its default sections written, as the last checks show.
        clsUtilData.SetAllVariableForWebService(profile, db.DBUtil, db.Conn, 11, 3, 8)
        Assert.Equal("Web Shop", clsUtilData.POSShopProperty("ProductLevelName"))
        ' The staff full name has two spaces between the names.
        Assert.Equal("Ann  Lee", clsUtilData.POSStaffData.szStaffFullName)
        Assert.Equal(3, clsUtilData.POSComputerID)
        Assert.Equal(14.0F, clsUtilData.POSReceiptDetailFont.SizeInPoints)
        Assert.True(New AMS.Profile.Xml With {.Name = profile}.HasSection("ReceiptPrinterSetting"))
        ' The default profile does not select OPOS.
        Assert.False(clsUtilData.POSPrintReceiptFromOPOS)
    End Sub

    <Fact>
    Public Sub WebServiceWithAnUnknownComputerStillLoadsTheShopAndStaff()
        Dim profile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        db.LoadShop()
        ' The shop and staff rows change after LoadShop, so the load must read them again.
        db.Exec("UPDATE ProductLevel SET ProductLevelName = 'Other Shop'; UPDATE Staffs SET StaffFirstName = 'Eve';")
        ' As in a fresh process, where no computer row has been loaded.
        clsUtilData.POSComputerProperty = Nothing
        ' Computer 99 has no row. The call still loads the shop and staff, and it leaves the
        ' default computer row Nothing.
        clsUtilData.SetAllVariableForWebService(profile, db.DBUtil, db.Conn, 11, 99, 8)
        Assert.Equal("Other Shop", clsUtilData.POSShopProperty("ProductLevelName"))
        Assert.Null(clsUtilData.POSDefaultComputerProperty)
        Assert.Equal("Eve  Lee", clsUtilData.POSStaffData.szStaffFullName)
    End Sub
End Class
