-- Sample rows for the example: one shop with a sale-mode row, one computer, one staff member.
INSERT INTO MainProperty (YearSetting, TotalDiscountRoundType, CalculateVATWhenFreeBill, CurrencyFormat, CurrencySymbol, CurrencyCode, CurrencyName)
  VALUES (0, 1, 1, '#,##0.00', '$', 'USD', 'Dollar');
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, ServiceCharge, VAT, OpenTime, CloseTime)
  VALUES (1, 'Sample Shop', 10, 7, '2000-01-01 08:00:00', '2000-01-01 22:00:00');
INSERT INTO ShopSaleMode (ShopID, SaleMode, PrintToKitchen, PayTypeAvailable, ServiceCharge, AutoCloseTransactionAfterPaid)
  VALUES (1, 2, 1, ',1,', 0, 1);
INSERT INTO ComputerProperty (ComputerID, POSFunction, ShowFastPayButton, PayTypeAvailable, PayTypeDefault, DiscountTypeAvailable, PrintToKitchen, RegistrationNumber)
  VALUES (1, 1, 1, ',1,2,3,', 1, ',1,2,3,4,', 1, 'POS-0001');
INSERT INTO PayType (TypeID, PayTypeCode, DisplayName, PayTypeGroupID, PayTypeOrdering) VALUES
  (1, 'CASH', 'Cash', 0, 1), (2, 'VISA', 'Visa', 1, 1), (3, 'MASTER', 'MasterCard', 1, 2);
INSERT INTO PayTypeGroup (PayTypeGroupID, PayTypeGroupName, LangID) VALUES (1, 'Credit card', 1);
INSERT INTO DiscountPriority (DiscountName, Priority) VALUES ('Member/StaffDiscount', 1), ('CouponDiscount', 2);
INSERT INTO Language (LangID, LangCultureString) VALUES (1, 'en-US');
INSERT INTO StaffRole (StaffRoleID, StaffRoleName) VALUES (1, 'Cashier');
INSERT INTO Staffs (StaffID, StaffRoleID, StaffCode, StaffFirstName, StaffLastName, Activated, LangID)
  VALUES (1, 1, 'S001', 'Mary', 'Smith', 1, 1);
INSERT INTO StaffPermission (StaffRoleID, PermissionName) VALUES (1, 'POSPayment_AllowAllPayment');
