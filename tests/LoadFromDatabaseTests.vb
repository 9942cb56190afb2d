''' <summary>
''' The main property, the computer with its payments and discounts, and the staff.
''' </summary>
Public Class LoadFromDatabaseTests
    Implements IClassFixture(Of TestDatabase)

    ''' <summary>
    ''' The database fixture is shared by all tests in this class, and each test resets the tables
    ''' it uses with its own DELETE statements.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    <Fact>
    Public Sub MainPropertyRowSetsRoundingVATAndFormats()
        ' CurrencyFormat "0.00" becomes the price format, while the amount and date-time formats
        ' are not in this row and keep fixed values.
        db.Exec("DELETE FROM MainProperty;
            INSERT INTO MainProperty (YearSetting, EachDiscountRoundType, TotalDiscountRoundType, ProductPriceRoundType,
              CalculateVATWhenFreeBill, VATRoundType, NoDecimalDigitForCalculateVAT, UseLockTableFunction, CurrencyFormat, BrandID, BrandName)
            VALUES (1, 4, 10, 2, 2, 3, 4, 1, '0.00', 7, 'Brand');")
        Assert.True(clsUtilData.SetPOSMainProperty(db.DBUtil, db.Conn))
        Assert.Equal(RoundType.Nearest_Quarter, clsUtilData.POSDiscountRoundType)
        Assert.Equal(RoundType.No_Rounding, clsUtilData.POSEachDiscountRoundType)
        Assert.Equal(RoundType.To_five, clsUtilData.POSTotalTransactionRoundType)
        Assert.Equal(RoundType.Small_One_Baht, clsUtilData.POSVATRoundType)
        Assert.Equal(CalculateVATWhenFreeBill.Ask, clsUtilData.POSCalculateVATWhenFreeBill)
        Assert.Equal(4, clsUtilData.POSNoDecimalDigitForCalculateVAT)
        Assert.True(clsUtilData.POSUseLockTableFunction)
        Assert.Equal("0.00", clsUtilData.StringFormat_Price)
        Assert.Equal("#,##0.##", clsUtilData.StringFormat_Amount)
        Assert.Equal("dd MMMM yyyy HH:mm:ss", clsUtilData.StringFormat_DateTime)
        Assert.Equal(7, clsUtilData.POSBrandID)
        Assert.Equal("Brand", clsUtilData.POSBrandName)
    End Sub

    <Fact>
    Public Sub NoMainPropertyRowGivesTheDefaultRow()
        ' With an empty table the load still returns True and uses defaults: no discount rounding,
        ' rounding to the nearest baht for totals, price format "#,##0.00" and an empty brand
        ' name.
        db.Exec("DELETE FROM MainProperty;")
        Assert.True(clsUtilData.SetPOSMainProperty(db.DBUtil, db.Conn))
        Assert.Equal(RoundType.No_Rounding, clsUtilData.POSDiscountRoundType)
        Assert.Equal(RoundType.Nearest_One_Baht, clsUtilData.POSTotalTransactionRoundType)
        Assert.Equal(CalculateVATWhenFreeBill.HaveVATFreeBill, clsUtilData.POSCalculateVATWhenFreeBill)
        Assert.Equal("#,##0.00", clsUtilData.StringFormat_Price)
        Assert.Equal("", clsUtilData.POSBrandName)
    End Sub

    ''' <summary>
    ''' Computer 3 offers pay types 1 to 4 and discounts 2 and 4; staff 8's role allows only normal
    ''' payments and staff 9's only other payments; Gift is the only other-receipt type; group 5 is
    ''' named in languages 1 and 3; only language 1 has a culture string.
    ''' </summary>
    Private Sub AddComputerAndPayTypes()
        db.Exec("DELETE FROM ComputerProperty; DELETE FROM PayType; DELETE FROM PayTypeGroup; DELETE FROM Staffs;
            DELETE FROM StaffPermission; DELETE FROM DiscountPriority; DELETE FROM PaymentTypeMaterialDocument; DELETE FROM Language;
            INSERT INTO ComputerProperty (ComputerID, POSFunction, ShowFastPayButton, PayTypeAvailable, PayTypeDefault, DiscountTypeAvailable)
              VALUES (3, 3, 1, ',1,2,3,4,', 12, ',2,4,');
            INSERT INTO PayType (TypeID, PayTypeCode, DisplayName, PayTypeGroupID, IsOtherReceipt) VALUES
              (1, 'CASH', 'Cash', 0, 0), (2, 'VISA', 'Visa', 5, 0), (3, 'MASTER', 'Master', 5, 0), (4, 'GIFT', 'Gift', 0, 1);
            INSERT INTO PaymentTypeMaterialDocument (PayTypeID, SaleDocumentTypeID, VoidDocumentTypeID) VALUES (4, 1, 2);
            INSERT INTO PayTypeGroup (PayTypeGroupID, PayTypeGroupName, LangID) VALUES (5, 'Cards', 1), (5, 'Karten', 3);
            INSERT INTO Staffs (StaffID, StaffRoleID, Activated) VALUES (8, 2, 1), (9, 3, 1);
            INSERT INTO StaffPermission (StaffRoleID, PermissionName) VALUES (2, 'POSPayment_AllowOnlyNormalPayment'),
              (3, 'POSPayment_AllowOnlyOtherPayment');
            INSERT INTO DiscountPriority (DiscountName, Priority) VALUES ('CouponDiscount', 1), ('Member/StaffDiscount', 2);
            INSERT INTO Language (LangID, LangCultureString) VALUES (1, 'en-GB');")
    End Sub

    <Fact>
    Public Sub ComputerLoadsPayTypesByPermissionAndLanguageWithOneHeaderPerGroup()
        AddComputerAndPayTypes()
        POSLanguageFunction.POSLangID = 1
        Assert.True(clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(db.DBUtil, db.Conn, 3, 8))

        Dim payTypes As New List(Of String)
        For Each row As DataRow In clsUtilData.dtPOSPayType.Rows
            payTypes.Add(row("PayTypeID") & ":" & row("DisplayName"))
        Next
        ' Cash comes first, then a header row with ID -1 named after group 5 in the current
        ' language, then that group's Visa and Master; Gift is left out for staff 8.
        Assert.Equal(New String() {"1:Cash", "-1:Cards", "2:Visa", "3:Master"}, payTypes.ToArray())
        Assert.Equal(3, clsUtilData.POSComputerID)
        Assert.Equal(ProgramFunction.KDSFunction, clsUtilData.POSFunction)
        Assert.True(clsUtilData.POSShowFastPayment)
        Assert.Equal(1, clsUtilData.POSDefaultPayment)
        Assert.Equal("en-GB", clsUtilData.CurrentCultureString)
        Assert.Equal(New DiscountType() {DiscountType.Coupon, DiscountType.Voucher}, clsUtilData.POSAvailableDiscountType)
        Assert.Equal(New DiscountType() {DiscountType.Voucher, DiscountType.Coupon, DiscountType.Member_Staff, DiscountType.Employe, DiscountType.Other}, _
                     clsUtilData.CalculateDiscountPriority)

        ' Other-receipt pay types only, in a language that has no culture string.
        POSLanguageFunction.POSLangID = 3
        ' For staff 9 only Gift remains; language 3 has no Language row, so the culture string
        ' falls back to "us-US" until SetCurrentLangCultureString reloads it for language 1.
        Assert.True(clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(db.DBUtil, db.Conn, 3, 9))
        Assert.Equal(1, clsUtilData.dtPOSPayType.Rows.Count)
        Assert.Equal(4, clsUtilData.dtPOSPayType.Rows(0)("PayTypeID"))
        Assert.Equal("us-US", clsUtilData.CurrentCultureString)
        POSLanguageFunction.POSLangID = 1
        clsUtilData.SetCurrentLangCultureString(db.DBUtil, db.Conn)
        Assert.Equal("en-GB", clsUtilData.CurrentCultureString)
    End Sub

    <Fact>
    Public Sub UnknownComputerReturnsFalseAndKeepsTheLoadedOne()
        AddComputerAndPayTypes()
        Assert.True(clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(db.DBUtil, db.Conn, 3, 8))
        ' An unknown computer ID returns False and leaves computer 3's loaded values in place.
        Assert.False(clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(db.DBUtil, db.Conn, 99, 8))
        Assert.Equal(3, clsUtilData.POSComputerID)
    End Sub

    <Fact>
    Public Sub StaffIsFoundOnlyWhenActivated()
        ' Staff 9 is inactive, and staff 8's own LangID is 3.
        db.Exec("DELETE FROM Staffs; DELETE FROM StaffRole;
            INSERT INTO StaffRole (StaffRoleID, StaffRoleName) VALUES (2, 'Cashier');
            INSERT INTO Staffs (StaffID, StaffRoleID, StaffCode, StaffFirstName, StaffLastName, Activated, LangID)
              VALUES (8, 2, 'S8', 'Ann', 'Lee', 1, 3), (9, 2, 'S9', 'Bob', 'Ray', 0, 1);")
        ' POSLangID starts at 0, so reading 3 afterwards shows that SetStaffDetail takes the
        ' language from the staff row.
        POSLanguageFunction.POSLangID = 0
        Assert.True(clsUtilData.SetStaffDetail(db.DBUtil, db.Conn, 8))
        ' The full name is expected as the first name, two spaces, then the last name.
        Assert.Equal("Ann  Lee", clsUtilData.POSStaffData.szStaffFullName)
        Assert.Equal(2, clsUtilData.POSStaffData.iStaffRoleID)
        Assert.Equal(3, POSLanguageFunction.POSLangID)
        Assert.Equal("S8", clsUtilData.RetrieveStaffDetail(db.DBUtil, db.Conn, 8).szStaffCode)

        ' An inactive staff member comes back as an empty record with ID 0, and SetStaffDetail
        ' returns False and leaves POSStaffData with ID 0.
        Assert.Equal(0, clsUtilData.RetrieveStaffDetail(db.DBUtil, db.Conn, 9).iStaffID)
        Assert.False(clsUtilData.SetStaffDetail(db.DBUtil, db.Conn, 9))
        Assert.Equal(0, clsUtilData.POSStaffData.iStaffID)
    End Sub
End Class
