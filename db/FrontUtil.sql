-- FrontUtil: MariaDB schema for the tables that the SQL in src/ and lib/ names.
-- Each table holds only the columns that the code selects, filters on, joins on, orders by
-- or reads from result rows. Columns that the code probes for as optional (Show Fields /
-- Columns.Contains) are left out, so that the code's fallback paths are the ones that run; only
-- PMS_PaymentToPMSSystem keeps IsChargeToRoom, which the PMS check reads.

-- ---------------------------------------------------------------------------------------------
-- Shop, computer and program settings
-- ---------------------------------------------------------------------------------------------

CREATE TABLE ProductLevel (
  ProductLevelID INT NOT NULL DEFAULT 0,
  ProductLevelName VARCHAR(100) NOT NULL DEFAULT '',
  ServiceCharge DECIMAL(18,4) NOT NULL DEFAULT 0,
  PrintBillDetailBeforeCheckBill INT NOT NULL DEFAULT 0,
  HasBuffetFeature INT NOT NULL DEFAULT 0,
  LockEditOrderAfterPrintBillDetail INT NOT NULL DEFAULT 0,
  HasCheckerSystem INT NOT NULL DEFAULT 0,
  PrintReferenceBarCodeInReceipt INT NOT NULL DEFAULT 0,
  VAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  OpenTime DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
  CloseTime DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
  PRIMARY KEY (ProductLevelID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ShopSaleMode (
  ShopID INT NOT NULL DEFAULT 0,
  SaleMode INT NOT NULL DEFAULT 0,
  PrintToKitchen INT NOT NULL DEFAULT 0,
  PayTypeAvailable VARCHAR(255) NULL,
  ServiceCharge DECIMAL(18,4) NOT NULL DEFAULT 0,
  PrintBillDetailBeforeCheckBill INT NOT NULL DEFAULT 0,
  ProcessAfterSubmitOrder INT NOT NULL DEFAULT 0,
  ProcessAfterSaveOrder INT NOT NULL DEFAULT 0,
  PrintCheckSummaryWhenPrintJobOrder INT NOT NULL DEFAULT 0,
  PrinterNameForCheckSummaryWhenPrintJobOrder VARCHAR(255) NULL,
  AutoSubmitOrderAfterHoldTransaction INT NOT NULL DEFAULT 0,
  AutoCloseTransactionAfterPaid INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ShopID, SaleMode)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ComputerProperty (
  ComputerID INT NOT NULL DEFAULT 0,
  POSFunction INT NOT NULL DEFAULT 0,
  ShowFastPayButton INT NOT NULL DEFAULT 0,
  PayTypeAvailable VARCHAR(255) NULL,
  PayTypeDefault INT NOT NULL DEFAULT 0,
  DiscountTypeAvailable VARCHAR(255) NOT NULL DEFAULT '-1',
  PrintToKitchen INT NOT NULL DEFAULT 0,
  RegistrationNumber VARCHAR(50) NULL,
  PRIMARY KEY (ComputerID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ComputerAccess (
  ProductLevelID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  StockToInvID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductLevelID, ComputerID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- One row.
CREATE TABLE MainProperty (
  YearSetting INT NOT NULL DEFAULT 0,
  EachDiscountRoundType INT NOT NULL DEFAULT 0,
  TotalDiscountRoundType INT NOT NULL DEFAULT 0,
  ProductPriceRoundType INT NOT NULL DEFAULT 0,
  FrontSystemType INT NOT NULL DEFAULT 0,
  CalculateVATWhenFreeBill INT NOT NULL DEFAULT 0,
  ServiceChargeRoundType INT NOT NULL DEFAULT 0,
  VATRoundType INT NOT NULL DEFAULT 0,
  DigitForRoundingDecimal INT NOT NULL DEFAULT 0,
  NoDecimalDigitForCalculateVAT INT NOT NULL DEFAULT 0,
  CalculateVATAfterRounding INT NOT NULL DEFAULT 0,
  UseLockTableFunction INT NOT NULL DEFAULT 0,
  AutoCloseTransactionAfterPaid INT NOT NULL DEFAULT 0,
  CurrencyFormat VARCHAR(50) NOT NULL DEFAULT '',
  QtyFormat VARCHAR(50) NOT NULL DEFAULT '',
  DateFormat VARCHAR(50) NOT NULL DEFAULT '',
  TimeFormat VARCHAR(50) NOT NULL DEFAULT '',
  CurrencySymbol VARCHAR(20) NOT NULL DEFAULT '',
  CurrencyCode VARCHAR(20) NOT NULL DEFAULT '',
  CurrencyName VARCHAR(50) NOT NULL DEFAULT '',
  FullDateTimeFormat VARCHAR(50) NOT NULL DEFAULT '',
  ShortDateTime VARCHAR(50) NOT NULL DEFAULT '',
  ShortDate VARCHAR(50) NOT NULL DEFAULT '',
  BrandID INT NOT NULL DEFAULT 0,
  BrandName VARCHAR(100) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ProgramPropertyValue (
  ProgramTypeID INT NOT NULL DEFAULT 0,
  PropertyID INT NOT NULL DEFAULT 0,
  KeyID INT NOT NULL DEFAULT 0,
  PropertyValue INT NOT NULL DEFAULT 0,
  PropertyTextValue VARCHAR(255) NULL,
  PropertyDateValue DATETIME NULL,
  PRIMARY KEY (ProgramTypeID, PropertyID, KeyID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE FrontConfigSetting (
  SectionName VARCHAR(100) NOT NULL DEFAULT '',
  EntryName VARCHAR(100) NOT NULL DEFAULT '',
  Value VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (SectionName, EntryName)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE SessionEndDayDetail (
  SessionDate DATE NOT NULL,
  ProductLevelID INT NOT NULL DEFAULT 0,
  IsEndDay INT NOT NULL DEFAULT 0,
  PRIMARY KEY (SessionDate, ProductLevelID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE WirelessProperty (
  ProductLevelID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductLevelID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE KDSSaleModeProperty (
  ShopID INT NOT NULL DEFAULT 0,
  SaleMode INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ShopID, SaleMode)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Language (
  LangID INT NOT NULL DEFAULT 0,
  LangCultureString VARCHAR(50) NULL,
  PRIMARY KEY (LangID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE DiscountPriority (
  DiscountName VARCHAR(50) NOT NULL DEFAULT '',
  Priority INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ErrorLog (
  ErrorID INT NOT NULL AUTO_INCREMENT,
  ErrorDateTime DATETIME NOT NULL,
  ErrorMessage TEXT NOT NULL,
  PRIMARY KEY (ErrorID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------------------------------------
-- Devices and printers
-- ---------------------------------------------------------------------------------------------

CREATE TABLE Printers (
  PrinterID INT NOT NULL DEFAULT 0,
  PrinterDeviceName VARCHAR(255) NOT NULL DEFAULT '',
  PrinterDeviceNameFor98 VARCHAR(255) NOT NULL DEFAULT '',
  Deleted INT NOT NULL DEFAULT 0,
  PRIMARY KEY (PrinterID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE TableZone (
  ZoneID INT NOT NULL DEFAULT 0,
  ShopID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ZoneID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PrinterByTableZone (
  ZoneID INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- One row.
CREATE TABLE MagneticCardReaderSetting (
  TrackDelimiterCharacter VARCHAR(10) NULL,
  EndDataDelimiter VARCHAR(10) NULL,
  DataTrackNo INT NOT NULL DEFAULT 0,
  MagneticReadingType INT NOT NULL DEFAULT 0,
  StartDataPosition INT NOT NULL DEFAULT 0,
  EndDataPosition INT NOT NULL DEFAULT 0,
  PositionFromBack INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE MaterialBarCodeReadingSetting (
  SettingID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (SettingID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE TextUserNameBarCodeReadingSetting (
  SettingID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (SettingID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Print_QRConfig (
  ConfigID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ConfigID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PrepaidCardConfig (
  ConfigID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ConfigID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ExchangeRate_Config (
  ConfigID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ConfigID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------------------------------------
-- Staff, members, language
-- ---------------------------------------------------------------------------------------------

CREATE TABLE Staffs (
  StaffID INT NOT NULL DEFAULT 0,
  StaffRoleID INT NOT NULL DEFAULT 0,
  StaffCode VARCHAR(50) NOT NULL DEFAULT '',
  StaffFirstName VARCHAR(100) NOT NULL DEFAULT '',
  StaffLastName VARCHAR(100) NOT NULL DEFAULT '',
  Activated INT NOT NULL DEFAULT 0,
  LastUseDate DATETIME NULL,
  Deleted INT NOT NULL DEFAULT 0,
  LangID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (StaffID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE StaffRole (
  StaffRoleID INT NOT NULL DEFAULT 0,
  StaffRoleName VARCHAR(100) NOT NULL DEFAULT '',
  PRIMARY KEY (StaffRoleID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE StaffPermission (
  StaffRoleID INT NOT NULL DEFAULT 0,
  PermissionName VARCHAR(100) NOT NULL DEFAULT '',
  PRIMARY KEY (StaffRoleID, PermissionName)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Members (
  MemberID INT NOT NULL DEFAULT 0,
  MemberCode VARCHAR(50) NOT NULL DEFAULT '',
  MemberGroupID INT NOT NULL DEFAULT 0,
  MemberFirstName VARCHAR(100) NULL,
  MemberLastName VARCHAR(100) NULL,
  PRIMARY KEY (MemberID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE MemberGroup (
  MemberGroupID INT NOT NULL DEFAULT 0,
  MemberGroupName VARCHAR(100) NULL,
  PRIMARY KEY (MemberGroupID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE QuestionDefineData (
  QDDID INT NOT NULL DEFAULT 0,
  QDDOrdering INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0,
  PRIMARY KEY (QDDID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE QuestionDefineOption (
  QDDID INT NOT NULL DEFAULT 0,
  OptionID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (QDDID, OptionID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------------------------------------
-- Payment
-- ---------------------------------------------------------------------------------------------

CREATE TABLE PayType (
  TypeID INT NOT NULL DEFAULT 0,
  PayTypeCode VARCHAR(50) NOT NULL DEFAULT '',
  DisplayName VARCHAR(100) NOT NULL DEFAULT '',
  IsVAT INT NOT NULL DEFAULT 0,
  IsOtherReceipt INT NOT NULL DEFAULT 0,
  IsPrepaid INT NOT NULL DEFAULT 0,
  IsRequire INT NOT NULL DEFAULT 0,
  IsOpenDrawer INT NOT NULL DEFAULT 0,
  PrepaidDiscountPercent DECIMAL(18,4) NOT NULL DEFAULT 0,
  PayTypeGroupID INT NOT NULL DEFAULT 0,
  DefaultPayPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  IsFixPrice INT NOT NULL DEFAULT 0,
  MaxNoPayInTransaction INT NOT NULL DEFAULT 0,
  NotCheckSamePaymentDetail INT NOT NULL DEFAULT 0,
  IsDisplayNameByOriginalPayType INT NOT NULL DEFAULT 0,
  PayTypeFunction INT NOT NULL DEFAULT 0,
  CanEditDeletePaymentInMultiple INT NOT NULL DEFAULT 0,
  PayTypeOrdering INT NOT NULL DEFAULT 0,
  ConvertPayTypeTo INT NOT NULL DEFAULT 0,
  EDCType INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TypeID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- No key: a pay type may have several document rows (the UNION in the queries folds repeats).
CREATE TABLE PaymentTypeMaterialDocument (
  PayTypeID INT NOT NULL DEFAULT 0,
  SaleDocumentTypeID INT NOT NULL DEFAULT 0,
  VoidDocumentTypeID INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PayTypeGroup (
  PayTypeGroupID INT NOT NULL DEFAULT 0,
  LangID INT NOT NULL DEFAULT 0,
  PayTypeGroupName VARCHAR(100) NOT NULL DEFAULT '',
  PRIMARY KEY (PayTypeGroupID, LangID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PaymentAmountButton (
  ButtonOrder INT NOT NULL DEFAULT 0,
  PaymentAmount DECIMAL(18,4) NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PMS_PaymentToPMSSystem (
  PayTypeID INT NOT NULL DEFAULT 0,
  IsChargeToRoom INT NOT NULL DEFAULT 0,
  PRIMARY KEY (PayTypeID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PMSCMC_PaymentMapping (
  ProductLevelID INT NOT NULL DEFAULT 0,
  PayTypeID INT NOT NULL DEFAULT 0,
  IsChargeToRoom INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductLevelID, PayTypeID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PMSCMC_ConfigSetting (
  ID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Currency (
  CurrencyID INT NOT NULL DEFAULT 0,
  CurrencyShortName VARCHAR(20) NULL,
  CashChange_MainCurrencyID INT NOT NULL DEFAULT 0,
  CashChange_SubCurrencyID INT NOT NULL DEFAULT 0,
  CashChange_SubCurrencyForAmountLessThan DECIMAL(18,4) NOT NULL DEFAULT 0,
  CurrencyRoundType INT NOT NULL DEFAULT 0,
  DigitForRoundingDecimal INT NOT NULL DEFAULT 0,
  CurrencyFormat VARCHAR(50) NULL,
  PRIMARY KEY (CurrencyID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ExchangeRate (
  ShopID INT NOT NULL DEFAULT 0,
  ExchangeDate DATE NOT NULL,
  MainCurrencyID INT NOT NULL DEFAULT 0,
  CurrencyID INT NOT NULL DEFAULT 0,
  ExchangeRate DECIMAL(18,6) NOT NULL DEFAULT 0,
  MainCurrencyRatio DECIMAL(18,4) NOT NULL DEFAULT 1,
  PRIMARY KEY (ShopID, ExchangeDate, CurrencyID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OtherIncomeType (
  IncomeCode VARCHAR(50) NOT NULL DEFAULT '',
  SaleMode INT NOT NULL DEFAULT 0,
  Activated INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE DepositProductSetting (
  DepositProductID INT NOT NULL DEFAULT 0,
  DepositToProductID INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE RewardPointSetting (
  Activated INT NOT NULL DEFAULT 0,
  StartPointTime DATETIME NOT NULL,
  EndPointTime DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------------------------------------
-- Products and promotions
-- ---------------------------------------------------------------------------------------------

CREATE TABLE ProductGroup (
  ProductGroupID INT NOT NULL DEFAULT 0,
  ProductLevelID INT NOT NULL DEFAULT 0,
  ProductGroupName VARCHAR(100) NOT NULL DEFAULT '',
  PRIMARY KEY (ProductGroupID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE ProductDept (
  ProductDeptID INT NOT NULL DEFAULT 0,
  ProductGroupID INT NOT NULL DEFAULT 0,
  ProductDeptName VARCHAR(100) NOT NULL DEFAULT '',
  PRIMARY KEY (ProductDeptID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Products (
  ProductID INT NOT NULL DEFAULT 0,
  ProductDeptID INT NOT NULL DEFAULT 0,
  ProductName VARCHAR(100) NOT NULL DEFAULT '',
  CanReturnProduct INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PromotionDiscount (
  PromotionID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (PromotionID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PromotionPriceGroup (
  PriceGroupID INT NOT NULL DEFAULT 0,
  TypeID INT NOT NULL DEFAULT 0,
  AmountType INT NOT NULL DEFAULT 0,
  BonusProductAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  Activated INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0,
  PRIMARY KEY (PriceGroupID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PromotionShopLink (
  PriceGroupID INT NOT NULL DEFAULT 0,
  ShopID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (PriceGroupID, ShopID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------------------------------------
-- Tables (seating)
-- ---------------------------------------------------------------------------------------------

CREATE TABLE TableNo (
  TableID INT NOT NULL DEFAULT 0,
  TableName VARCHAR(50) NOT NULL DEFAULT '',
  PRIMARY KEY (TableID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE TransactionTables (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  TableID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, TableID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------------------------------------
-- Transactions
-- ---------------------------------------------------------------------------------------------

CREATE TABLE OrderTransactionFront (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  TransactionName VARCHAR(100) NULL,
  QueueName VARCHAR(100) NULL,
  MemberDiscountID INT NOT NULL DEFAULT 0,
  TransactionStatusID INT NOT NULL DEFAULT 0,
  SaleDate DATE NULL,
  TableID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderTransaction (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  TransactionName VARCHAR(100) NULL,
  QueueName VARCHAR(100) NULL,
  MemberDiscountID INT NOT NULL DEFAULT 0,
  TransactionStatusID INT NOT NULL DEFAULT 0,
  SaleDate DATE NULL,
  ShopID INT NOT NULL DEFAULT 0,
  CloseComputerID INT NOT NULL DEFAULT 0,
  SessionID INT NOT NULL DEFAULT 0,
  TableID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- No key: a transaction may have several payment rows.
CREATE TABLE PayDetail (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PayTypeID INT NOT NULL DEFAULT 0,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE CashOutOrderTransaction (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  CashOutDate DATE NULL,
  ShopID INT NOT NULL DEFAULT 0,
  TransactionStatusID INT NOT NULL DEFAULT 0,
  SessionID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- No SessionID here: DepositCash_GetTotalDepositAmount names SessionID unqualified.
CREATE TABLE CashOutOrderDetail (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  CashOutType INT NOT NULL DEFAULT 0,
  CashOutPrice DECIMAL(18,4) NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Child tables of a front transaction, keyed by TransactionID and ComputerID.

CREATE TABLE OrderTransactionSummaryTemp (
  SummaryID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, SummaryID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderDetailFront (
  OrderDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderUnSelectComponent (
  OrderDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderDiscountDetailFront (
  DiscountDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, DiscountDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderDetailPriceCalculateTemp (
  OrderDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderDetailPriceOtherDiscountTemp (
  OrderDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderProductSetLinkDetailFront (
  OrderDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderVoucherDiscountDetailFront (
  VoucherDiscountID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, VoucherDiscountID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PayByVoucherFront (
  VoucherID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, VoucherID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE OrderCalculateNPromotionToBonusProductTemp (
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE PayDetailFront (
  PayDetailID INT NOT NULL DEFAULT 0,
  TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, PayDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Tables whose columns the code only lists (Show Fields).

CREATE TABLE OrderTransactionOtherIncomeDetailFront (
  OtherIncomeDetailID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (OtherIncomeDetailID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE HistoryOfChangeDetailSubmitOrder (
  HistoryID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (HistoryID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE HistoryOfMoveOrderDetail (
  HistoryID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (HistoryID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE HistoryOfMoveTable (
  HistoryID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (HistoryID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
