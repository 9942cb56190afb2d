' Holds the front program's process-wide configuration in shared fields, fills them from a profile
' XML file and a MySQL database, and offers helpers that read that state for printing, payment,
' currency, language and logging. Startup runs in stages. An InitailProgramFrontVariable overload
' reads the XML sections for database, fonts, display and ports, receipt printer with header
' logos, and job order. Then SetPOSMainProperty, SetPOSComputerPropertyAndPaymentAvailable and
' SetShopPropertyAndOperateTimeVAT load database rows, in the order SetAllVariableForWebService
' uses. The shop step snapshots the main, shop and computer rows and the program property list,
' and SetAllPropertyBySaleMode later rewrites the live rows from a sale mode row or from those
' snapshots. Missing XML sections and entries are often written back with defaults, and several
' database reads fall back to an empty table on error.
Option Explicit On

Imports POSSerialPort
Imports pRoMiSeUtil
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports pRoMiSeProgramProperty

Partial Public Class clsUtilData

    ''--------------------Program Front Function------------------------------

    Public Shared ModuleVersion As String


    ''' <summary>
    ''' Selects which program variant is running. SetDataFromXMLVariable maps FrontProgramType 1 to
    ''' ProductionProgram and any other numeric value to FrontProgram.
    ''' SetShopPropertyAndOperateTimeVAT applies its extra in-memory overrides only for
    ''' ProductionProgram.
    ''' </summary>
    Public Enum ProgramFor
        FrontProgram = 0
        ProductionProgram = 1
        PrintManager = 2
    End Enum
    Public Shared POSFrontProgramFor As ProgramFor

    ''' <summary>
    ''' Read from the DatabaseSetting section of the profile by SetDataFromXMLVariable, as is the
    ''' database name below; an absent entry gives an empty string rather than an error.
    ''' </summary>
    Public Shared POSIPAddress As String
    Public Shared POSDBName As String

    ''' <summary>
    ''' Compared in SetShopPropertyAndOperateTimeVAT against one MainSystemForCompany member to
    ''' decide whether SetPropertyForMyKitchen runs after the shop row is loaded.
    ''' </summary>
    Public Shared POSMainSystemCompany As MainSystemForCompany

    '------------------------Brand . . . -----------------------------------
    Public Shared POSBrandID As Integer
    Public Shared POSBrandName As String

    '----------------------Shop Information------------------------------------
    Public Shared POSShopID As Integer
    Public Shared POSShopVAT As Decimal
    ''' <summary>
    ''' Inventory ID returned by GetComputerStockToInvID for the current shop and computer during
    ''' shop setup.
    ''' </summary>
    Public Shared POSInvID As Integer


    ''' <summary>
    ''' Assigned only after GetComputerProperty returns a row, so an unknown computer ID leaves the
    ''' previous value in place.
    ''' </summary>
    Public Shared POSComputerID As Integer

    '----------------------Interface POS-------------------------------------
    Public Shared POSCurrentInterface As ShopType
    Public Shared POSFunction As ProgramFunction


    '--------------------------POS Main setting --------------------------------

    Public Shared POSMainProperty As DataRow
    ''' <summary>
    ''' Live shop row. SetPropertyForFrontProductionProgram, SetPropertyForMyKitchen and
    ''' SetAllPropertyBySaleMode write into it in memory, so its values can differ from the row
    ''' stored in the database.
    ''' </summary>
    Public Shared POSShopProperty As DataRow
    ''' <summary>
    ''' Live computer row. SetAllPropertyBySaleMode rewrites its PrintToKitchen and PayTypeAvailable
    ''' columns whenever the sale mode changes, and the production program forces a non-zero
    ''' PrintToKitchen to 2.
    ''' </summary>
    Public Shared POSComputerProperty As DataRow
    Public Shared POSHotSpotWirelessProperty As DataRow

    ''' <summary>
    ''' Holds one row per configured sale mode for the shop. SetAllPropertyBySaleMode finds a row by
    ''' its SaleMode column, and a sale mode with no row uses the default copies instead.
    ''' </summary>
    Public Shared POSShopSaleModeProperty As DataTable
    Public Shared POSKDSSaleModeProperty As DataTable
    ''' <summary>
    ''' Read and written by numeric ID through ProgramPropertyFunction. SetAllPropertyBySaleMode
    ''' overwrites IDs 57, 60, 44 and 131 here, while the default list keeps the values loaded at
    ''' shop setup.
    ''' </summary>
    Public Shared POSProgramPropertyList As List(Of ProgramPropertyFunction.ProgramProperty_Data)

    ''' <summary>
    ''' Filled by SetStaffDetail. RetrieveStaffDetail returns this value directly when the requested
    ''' staff ID equals its iStaffID, and skips the database read.
    ''' </summary>
    Public Shared POSStaffData As Data_StaffDetail

    '--------------------------POS Port Setting----------------------------

    Public Shared POSPortProperty As POSPort
    ''' <summary>
    ''' Built at the end of computer setup from the QR print configuration read from the database.
    ''' </summary>
    Public Shared POSPrintQRConfig As PrintQRConfig_Data

    '--------------------------For Auto Gen Item, load from DB -----------------

    Public Shared POSDefaultMainProperty As DataRow
    ''' <summary>
    ''' With the main property copy just above, these hold the state taken at the end of
    ''' SetShopPropertyAndOperateTimeVAT. CopyDataRow detaches the rows from the live ones, and the
    ''' list is a separate List built from the live one, so SetAllPropertyBySaleMode can restore
    ''' values after a sale mode has changed them.
    ''' </summary>
    Public Shared POSDefaultShopProperty As DataRow
    Public Shared POSDefaultComputerProperty As DataRow
    Public Shared POSDefaultProgramPropertyList As List(Of ProgramPropertyFunction.ProgramProperty_Data)


    '---------------------Magnetic Card ---------------------------------
    Public Shared POSMagneticReaderProperty As MagneticReaderProperty

    Public Shared POSBarcodeReadingSetting As MaterialBarCodeReadingSetting
    Public Shared POSStaffBarCodeReaderSetting As StaffTextBarCodeReadingSetting
    '-------------------Sale Mode Property -------------------------
    ' Normal POS Interface
    ' sale mode for Restaurant POS Interface
    ' 1 = Dine In
    ' 2 = Take Away
    ' 3 = Delivery
    ' 4 = Deposit
    ' 5 = Drive Thru


    Private Shared currentSaleMode As Integer
    Public Shared HasSaleMode_TakeAway As Boolean
    Public Shared HasSaleMode_Delivery As Boolean
    Public Shared HasSaleMode_Deposit As Boolean
    Public Shared HasSaleMode_DriveThru As Boolean
    Public Shared DepositSaleMode_ConfigSetting As DepositSaleModeSetting_Data

    Public Shared POSCloneTransactionType As CloneTransactionType

    '---------------------Service Charge---------------------
    Public Shared POSServiceCharge As Decimal
    Public Shared POSServiceChargeType As ServiceChargeType

    ''' <summary>
    ''' Loaded in GetAndCheckOtherIncomeTypeSetting. When the table has rows, that method appends
    ''' any missing AmountOrPercent, CalculateIncludeServiceCharge, NotCalculateWhenOverPrice and
    ''' ForPayTypeID columns so readers can rely on them.
    ''' </summary>
    Public Shared POSOtherIncomeSetting As DataTable

    '--------------Order Detail --------------
    Public Shared dtOrderTransactionField As DataTable
    Public Shared dtOrderDetailField As DataTable
    Public Shared dtOrderProductSetLinkField As DataTable

    Public Shared dtPayByVoucherField As DataTable
    Public Shared dtPayDetailField As DataTable

    Public Shared dtOtherIncomeField As DataTable

    Public Shared dtMaxCheckerOrderNoField As DataTable

    '------------- KDS Field----------------------------
    Public Shared dtKDSOrderProcessHeaderField As DataTable
    Public Shared dtKDSOrderProcessDetailField As DataTable

    '------------- Product --------------------
    Public Shared dtProductGroupField As DataTable
    ''' <summary>
    ''' The product field tables are searched by their Field column in
    ''' GetCurrentLangIDForDisplayProductName and GetValidLangIDForProductName to see whether a name
    ''' column for the current language, such as ProductName3, exists.
    ''' </summary>
    Public Shared dtProductDeptField As DataTable
    Public Shared dtProductField As DataTable

    '------------------ History Of Change ------------------
    Public Shared dtHistoryOfChangeDetailField As DataTable
    Public Shared dtHistoryOfMoveOrderDetailField As DataTable
    Public Shared dtHistoryOfMoveTableField As DataTable

    '--------------------Program Date---------------------
    Public Shared POSCurrentDate As Date
    Public Shared POSCurrentDateTime As Date

    ''' <summary>
    ''' Used by RefreshCurrentDepositCashAmount to limit deposit and cash totals to one session when
    ''' the deposit setting asks for it.
    ''' </summary>
    Public Shared POSCurrentSessionID As Integer
    Public Shared POSCurrentSessionDate As Date


    ''' <summary>
    ''' Read from BackupTransactionFolder in the DatabaseSetting section; empty when the entry is
    ''' absent.
    ''' </summary>
    Public Shared POSBackupTransactionFolder As String

    ''----------------Receipt Type-----------------------------
    Public Shared POSProfileXMLFile As String
    ''----------------- No of Reset Receipt ----------------
    Public Shared POSResetReceiptType As Integer
    '----------------- Link To Other Program ---------------
    Public Shared POSLink2OtherSystem As POSLinkToOtherSystem.POSLinkToOtherSystem


    '----------------- Pay Type -----------------

    Public Shared dtPOSPayType As DataTable
    ''' <summary>
    ''' Payment amount buttons, reloaded each time the computer settings are loaded.
    ''' </summary>
    Public Shared dtPOSPaymentAmountButton As DataTable
    ''' <summary>
    ''' Taken from the computer row's PayTypeDefault column; any value above 9 is replaced by 1.
    ''' </summary>
    Public Shared POSDefaultPayment As Integer

    ''' <summary>
    ''' Sets the order in which discount types are calculated. It is built from the discount
    ''' priority table and then completed by CheckHasAllDiscountInDiscountPriority, so each of the
    ''' five types appears: a missing Voucher is inserted at the front and the others are appended.
    ''' </summary>
    Public Shared CalculateDiscountPriority() As DiscountType
    ''' <summary>
    ''' Discount types enabled on this computer, parsed from DiscountTypeAvailable; the code 1
    ''' contributes both Member_Staff and Employe.
    ''' </summary>
    Public Shared POSAvailableDiscountType() As DiscountType

    ''' <summary>
    ''' Set in SetDisplayAndPortVariable; only the value 1 in DisplayChangeDialogWhenPayByCash turns
    ''' it on.
    ''' </summary>
    Public Shared POSDisplayChangeDialog As Boolean

    Public Shared POSCalculatePromotionBaseOnSubmitDateTime As Boolean

    Public Shared InputCouponVoucherReadFromBarCode As Boolean
    Public Shared InputCouponVoucherFrontPartDigit As Integer
    Public Shared InputCouponVoucherDelimeter As String

    '------------Discount-----------------
    Public Shared POSDiscountHasSaleMode As Boolean
    Public Shared POSDiscountFromRedeemPoint As Boolean
    Public Shared POSHasSCDPromotion As Boolean
    Public Shared POSPromotionLockPaymentFeature As Boolean
    Public Shared POSCheckProductCanOrderTogetherFeature As Boolean
    Public Shared POSPromotionPackageFeature As Integer
    Public Shared POSEVoucherSetting As EVoucherSetting

    '------------ Question Info ------
    Public Shared dtPOSQuestionData As DataTable
    Public Shared dtPOSQuestionOption As DataTable
    Public Shared SaveQuestionDataToAllSaleMode As Boolean

    '---------------- Calculate VAT Method ---------------
    Public Shared POSCalculateVATAfterRounding As Boolean
    Public Shared POSCalculateVATWhenFreeBill As CalculateVATWhenFreeBill
    Public Shared POSUseLockTableFunction As Boolean

    '---------------- Display Year ---------------
    Public Shared POSDisplayYear As Integer


    Public Shared POSShopOpenTime As Date
    Public Shared POSShopCloseTime As Date


    '================================ Round Type ===============

    Public Shared POSEachDiscountRoundType As RoundType
    Public Shared POSDiscountRoundType As RoundType
    Public Shared POSTotalTransactionRoundType As RoundType
    Public Shared POSServiceChargeRoundType As RoundType
    Public Shared POSVATRoundType As RoundType
    Public Shared POSProductPriceRoundType As RoundType
    ''' <summary>
    ''' Number of decimal digits taken from DigitForRoundingDecimal in the main row, or 0 when that
    ''' column cannot be read.
    ''' </summary>
    Public Shared POSNoDigitForRoundingDecimal As Integer
    ''' <summary>
    ''' SetPOSMainPropertyFromDataTable always sets this to 0, whatever the database holds.
    ''' </summary>
    Public Shared POSNoDigitForVATRoundingDecimal As Integer
    ''' <summary>
    ''' Digit count used by CalculateVATForRoundingDigit. A value of 4 truncates to four places, and
    ''' any other value rounds through a format string.
    ''' </summary>
    Public Shared POSNoDecimalDigitForCalculateVAT As Integer
    '------ Lock Input Member When Has Promotion -----------
    Public Shared POSManualSelectPromotion As Boolean
    Public Shared POSLockInputMember As Integer

    Public Shared POSOutOfStockType As OutOfStockProduct

    Public Shared POSSwitchProductNameInFront As Boolean
    Public Shared POSLangIDForProductNameIn2dScreen As Integer

    ''' <summary>
    ''' Says how amounts are handled when an order is added; the production program forces
    ''' NormalAddOrder.
    ''' </summary>
    Public Enum AddAmountOrderType As Integer
        NormalAddOrder = 0
        SplitAmountWhenOrder = 1
        SemiManualSplit = 2
    End Enum

    Public Shared POSAmountWhenAddOrderType As AddAmountOrderType
    Public Shared POSAutoSubmitOrderForNotPrintProduct As Boolean
    Public Shared POSCheckRealTimeStock As Boolean

    Public Shared POSAssignSeatWhenOrder As Boolean
    Public Shared POSAssignGroupNoWhenOrder As Boolean

    Public Shared POSPrintShortReceiptType As PrintShortReceiptType
    Public Shared POSCheckNewChangeWhenPrintBillDetail As Boolean

    Public Shared POSCalculateAllStepProcessTime As Boolean


    Public Shared POSExchangeCurrncyFeature As Boolean
    Public Shared POSExchangeConfig As ExchangeCurrencyConfig_Data
    Public Shared dtAllExchangeCurrency As DataTable

    Public Shared POSCancelReceiptWhenNewFullTax As Boolean

    '---------------- Convert N-Promotion to Bonus Product ---------------
    Public Shared POSConvertNPromoToBonusProduct As ConvertNPromotionToBonusProduct_Data


    '-------- No Range In Hour-------------
    Public Shared noRangeInHour As Integer
    Public Shared noMinuteInRange As Integer
    Public Shared totalRangeInDay As Integer

    '------------------Receipt Printer------------------------ 
    Public Shared POSReceiptPrinter As ReceiptPrinterDetail_Data
    Public Shared POSCustomReceiptPrinter As ReceiptPrinterDetail_Data

    Public Shared OPOSReceiptPrinter As COPTRLib.OPOSPOSPrinterClass
    ''' <summary>
    ''' Read from PrinterFontCodePage only when the receipt printer type is 2 and printers are being
    ''' set up.
    ''' </summary>
    Public Shared OPOSPrinterCodePage As Integer
    ''' <summary>
    ''' Set to the configured receipt printer name followed by Drawer. OpenCashDrawer passes it to
    ''' the OPOS drawer call when the drawer port is 99 and OPOS printing is active.
    ''' </summary>
    Public Shared OPOSDrawerName As String

    ''' <summary>
    ''' Reset to False on every call of SetReceiptPrinterVariableAndHeaderLogo. It becomes True only
    ''' when printer type 2 is set up and the OPOS initializer returns an object.
    ''' ReleaseOPOSPrinter, ReleaseAllResourceWhenExitProgram, TestOPOSPrint and OpenCashDrawer
    ''' check it before touching the OPOS printer.
    ''' </summary>
    Public Shared POSPrintReceiptFromOPOS As Boolean
    Public Shared POSPrintFunction As Integer

    'Receipt Format
    Public Shared POSReceiptNextNoLine As Single
    ''' <summary>
    ''' Receipt fonts set by either SetFontVariable overload. POSReceiptNextNoLine, declared above
    ''' them, is kept at or below 5 and defaults to 0.75 when its stored value is not numeric.
    ''' </summary>
    Public Shared POSReceiptFirstLineHeaderFont As System.Drawing.Font
    Public Shared POSReceiptOtherLineHeaderFont As System.Drawing.Font
    Public Shared POSReceiptDetailFont As System.Drawing.Font
    Public Shared POSReceiptProductAndPaymentFont As System.Drawing.Font
    Public Shared POSReceiptTotalPriceFont As System.Drawing.Font
    Public Shared POSReceiptCashChangeFont As System.Drawing.Font
    Public Shared POSReceiptFooterFont As System.Drawing.Font
    Public Shared POSReceiptTimeInOutFont As System.Drawing.Font
    Public Shared POSReceiptTimeInOutAtFooterFont As System.Drawing.Font
    Public Shared POSReceiptTableNoFont As System.Drawing.Font

    Public Shared POSCustomPrintCompanyAddrFont As System.Drawing.Font
    Public Shared POSCustomPrintCompanyNameFont As System.Drawing.Font


    'Job Order Header
    Public Shared POSJobOrderPaperWidth As Integer
    ''' <summary>
    ''' Job order fonts set by SetJobOrderPropertyVariable or SetJobOrderFontVariableFromWebService.
    ''' The price summary and customer summary fonts fall back to a clone of the detail font when
    ''' they have no entry of their own.
    ''' </summary>
    Public Shared POSJobOrderHeaderFont As System.Drawing.Font
    Public Shared POSJobOrderTransactionNameFont As System.Drawing.Font
    Public Shared POSJobOrderDetailFont As System.Drawing.Font
    Public Shared POSJobOrderCommentFont As System.Drawing.Font
    Public Shared POSJobOrderComponentFont As System.Drawing.Font
    Public Shared POSJobOrderPriceSummaryFont As System.Drawing.Font
    Public Shared POSJobOrderCustomerSummaryFont As System.Drawing.Font

    '----------------------------- Header Logo ----------------------------

    Public Shared POSHeaderLogoData() As HeaderLogo_Data
    Public Shared POSPrintCustomerPackageInBill As Boolean

    '----------------------------- AdVision -------------------------------

    Public Shared POSHasAdvisionFeature As Boolean
    ''' <summary>
    ''' SetDisplayAndPortVariable sets this back to False every time it runs.
    ''' </summary>
    Public Shared POSAdVisionRunning As Boolean
    Public Shared POSAdVisionFolderPath As String

    Public Shared POSAddProductInProductSetInOrder As Boolean
    Public Shared POSHasCashOutFeature As Boolean
    Public Shared POSHasShopExpenseFeature As Boolean
    Public Shared POSPrintProductNameLangIDInReceipt As Integer

    Public Shared POSRecordDetailWhenPrintReceipt As Boolean

    '-------------------------------- KDS System --------------------------------
    Public Shared POSHasKDSSystem As Boolean

    ''-------------------- Reference No for Transaction--------------------
    ' If Create New Reference No for transaction, this variavle will return as 1
    Public Shared POSCreateReferenceNoForTransaction As Integer
    Public Shared POSHasRewardPoint As Boolean
    Public Shared POSHasRedeemPoint As Boolean
    Public Shared POSThirdPartyRewardSystem As RewardPoint3rdParty
    Public Shared POSHasOfflineMemberForReward As Boolean

    '-------------------------------- Thai Smart Purse --------------------------------
    Public Shared POSHasThaiSmartPurse As Boolean
    Public Shared POSJobOrderToDBFeature As Integer

    Public Shared POSDisplayPriceAtProductSetParent As Boolean
    Public Shared POSHotspotWirelessFeature As Boolean

    '-------------- 2 Receipt Account ------------
    Public Shared POSHas2ReceiptAccount As Boolean
    Public Shared POS2ReceiptAccountType As Integer

    '------------- Prepaid Card ------------------
    Public Shared POSHasPrepaidCardFeature As Boolean
    Public Shared POSPrepaidFeatureType As Integer
    Public Shared POSPrepaidConfig As PrepaidConfig_Data

    '------------ CRM Feature -------------------
    Public Shared POSCRMFeature As Boolean
    '------------ Export Member Text File -------
    Public Shared POSExportMemberTextFileWhenFinishPayment As Integer
    Public Shared POSExportMemberTextFileSetting As Data_ExportMemberTextFileIndoSetting

    Public Shared POSExportToOtherSystem As POSExportDataToOtherSystem.POSExportDataToOtherSystem

    Public Shared POSMembershipFeature As MembershipFeatureType
    '----------- Loyalty Feature PTT --------------
    Public Shared POSPTTProperty As POSManagePTTFeature.POSManagePTTFeature

    '------------------- PMS -------------------------------------

    Public Shared POSHasPMSHotelSystem As Boolean
    Public Shared PMS_PayTypeToPMS As DataTable

    '--------------------- Comanche PMS ----------------------------

    Public Shared POSHasComanchePMSHotelSystem As Boolean
    Public Shared CMCPMS_PayTypeToPMS As DataTable
    Public Shared CMCPMS_ExportUsageStockToTextFile As Boolean

    '--------------- Buffet -------------------------------------
    Public Shared POSBuffet_SaveNoCustomerByBuffetProductType As Integer
    Public Shared POSBuffet_AddOrderAfterPaidTransaction As Integer

    '------------- Deposit Cash Feature -----------------------------

    Public Shared POSDepositCashSetting As DepositCashSetting

    '------------------ Use Database for Each Terminal ------------
    Public Shared POSUseDatabaseForEachTerminal As Boolean

    Public Shared POSDisplayOrderAtEndOfList As Boolean
    Public Shared HasJumptoFirstOrderForKDS As Boolean
    Public Shared POSAutoExportImportData As Boolean
    Public Shared POSShowFastPayment As Boolean
    ' --------------- Add Product In PackageFeature
    Public Shared POSAddProductInPackageFeature As Boolean
    Public Shared CurrentCultureString As String

    '--------------------------------- Format -----------------------------

    Private Shared dtDisplayLang As DataTable

    ''' <summary>
    ''' Display formats filled by SetPOSMainPropertyFromDataTable from the main row, with built-in
    ''' defaults for any value that is empty or could not be read.
    ''' </summary>
    Public Shared StringFormat_Price As String
    Public Shared StringFormat_Amount As String
    Public Shared StringFormat_Date As String
    Public Shared StringFormat_Time As String
    Public Shared StringFormat_DateTime As String
    Public Shared StringFormat_CurrencySymbol As String
    Public Shared StringFormat_CurrencyCode As String
    Public Shared StringFormat_CurrencyName As String

    Public Shared StringFormat_Percent As String

    ''' <summary>
    ''' Short receipt formats. They default to day, month and year patterns and are overridden by
    ''' the ShortDate and ShortDateTime columns when those can be read and are not empty.
    ''' </summary>
    Public Shared StringFormat_PrintReceiptDate As String
    Public Shared StringFormat_PrintReceiptDateTime As String
    Public Shared StringFormat_PrintReceiptTime As String

    ''' <summary>
    ''' Section names in the profile XML file. The font and job order names also serve as the group
    ''' names passed to GetFrontConfigSetting for database configuration.
    ''' </summary>
    Private Const POSDatabaseSettingNodeName As String = "DatabaseSetting"
    Private Const POSFontSettingNodeName As String = "FontSetting"
    Private Const POSDisplayAndPortSettingNodeName As String = "DisplayAndPortSetting"
    Private Const POSReceiptPrinterSettingNodeName As String = "ReceiptPrinterSetting"
    Private Const POSJobOrderSettingNodeName As String = "JobOrderSetting"
    Private Const POSCustomReceiptPrinterSettingNodeName As String = "CustomReceiptPrinterSetting"

    ''' <summary>
    ''' Set by SetDataFromXMLVariable from FrontModuleWriteLogFile, where only the value 1 enables
    ''' it. It gates several log writes in this class, but the catch in SetDisplayAndPortVariable
    ''' writes its log line regardless.
    ''' </summary>
    Public Shared POSSaveToLogFile As Boolean

    ''' <summary>
    ''' Runs the XML-only startup with every part enabled and printer error messages shown.
    ''' </summary>
    Public Shared Sub InitailProgramFrontVariable(ByVal profileXMLFile As String)
        Call InitailAllProgramFrontVariable(profileXMLFile, True, True, True, True, True)
    End Sub

    ''' <summary>
    ''' Lets the caller skip fonts, display and ports, receipt printer setup or job order fonts. The
    ''' receipt printer flag does not skip header logo loading, which always runs.
    ''' </summary>
    Public Shared Sub InitailProgramFrontVariable(ByVal profileXMLFile As String, _
                                                  ByVal isDisplayErrorMessage As Boolean, _
                                                  ByVal isInitFont As Boolean, _
                                                  ByVal isInitDisplayAndPort As Boolean, _
                                                  ByVal isInitReceiptPrinter As Boolean, _
                                                  ByVal isInitJobOrder As Boolean)

        Call InitailAllProgramFrontVariable(profileXMLFile, isDisplayErrorMessage, isInitFont, isInitDisplayAndPort, isInitReceiptPrinter, isInitJobOrder)
    End Sub

    ''' <summary>
    ''' Order matters here. SetDataFromXMLVariable runs first because it sets POSSaveToLogFile,
    ''' which SetDisplayAndPortVariable checks before logging. The program variant assigned at the
    ''' top is then replaced by the value read from the file.
    ''' </summary>
    Private Shared Sub InitailAllProgramFrontVariable(ByVal profileXMLFile As String, _
                                                      ByVal isDisplayErrorMessage As Boolean, _
                                                       ByVal isInitFont As Boolean, _
                                                       ByVal isInitDisplayAndPort As Boolean, _
                                                       ByVal isInitReceiptPrinter As Boolean, _
                                                       ByVal isInitJobOrder As Boolean)

        POSFrontProgramFor = ProgramFor.FrontProgram

        POSProfileXMLFile = profileXMLFile
        ' dtDisplayLang is replaced with a new empty table on each initialization.
        dtDisplayLang = New DataTable()

        SetDataFromXMLVariable(profileXMLFile)
        If isInitFont Then
            SetFontVariable(profileXMLFile)
        End If

        If isInitDisplayAndPort Then
            SetDisplayAndPortVariable(profileXMLFile)
        End If

        ' Always runs so that header logos and the basic printer fields load. The flag, inverted
        ' into notSetPrinter, only decides whether printers are validated and the OPOS and custom
        ' printers are set up.
        SetReceiptPrinterVariableAndHeaderLogo(profileXMLFile, isDisplayErrorMessage, Not isInitReceiptPrinter)

        If isInitJobOrder Then
            SetJobOrderPropertyVariable(profileXMLFile)
        End If

    End Sub

    ''' <summary>
    ''' Database-aware startup. Fonts and job order fonts come from the database config rows when
    ''' their group has rows, and from the XML file otherwise.
    ''' </summary>
    Public Shared Sub InitailProgramFrontVariable(ByVal dbUtil As CDBUtil, _
                                                  ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                  ByVal profileXMLFile As String)

        Call InitailAllProgramFrontVariable(dbUtil, conn, profileXMLFile, True, True, True, True, True)
    End Sub

    Public Shared Sub InitailProgramFrontVariable(ByVal dbUtil As CDBUtil, _
                                                  ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                  ByVal profileXMLFile As String, _
                                                  ByVal isDisplayErrorMessage As Boolean, _
                                                  ByVal isInitFont As Boolean, _
                                                  ByVal isInitDisplayAndPort As Boolean, _
                                                  ByVal isInitReceiptPrinter As Boolean, _
                                                  ByVal isInitJobOrder As Boolean)
        Call InitailAllProgramFrontVariable(dbUtil, conn, profileXMLFile, isDisplayErrorMessage, isInitFont, isInitDisplayAndPort, isInitReceiptPrinter, isInitJobOrder)
    End Sub

    ''' <summary>
    ''' Shorthand that turns on fonts, display and ports, receipt printer and job order, and passes
    ''' the caller's error message flag.
    ''' </summary>
    Private Shared Sub InitailAllProgramFrontVariable(ByVal dbUtil As CDBUtil, _
                                                      ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                      ByVal profileXMLFile As String, _
                                                      ByVal isDisplayErrorMessage As Boolean)
        Call InitailAllProgramFrontVariable(dbUtil, conn, profileXMLFile, isDisplayErrorMessage, True, True, True, True)
    End Sub

    ''' <summary>
    ''' Unlike the XML-only version, this does not assign POSFrontProgramFor before reading, but
    ''' SetDataFromXMLVariable still sets it from the file. The display, port and receipt printer
    ''' settings always come from the XML file, even here.
    ''' </summary>
    Private Shared Sub InitailAllProgramFrontVariable(ByVal dbUtil As CDBUtil, _
                                                    ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                    ByVal profileXMLFile As String, _
                                                    ByVal isDisplayErrorMessage As Boolean, _
                                                    ByVal isInitFont As Boolean, _
                                                    ByVal isInitDisplayAndPort As Boolean, _
                                                    ByVal isInitReceiptPrinter As Boolean, _
                                                    ByVal isInitJobOrder As Boolean)

        POSProfileXMLFile = profileXMLFile
        dtDisplayLang = New DataTable()
        SetDataFromXMLVariable(profileXMLFile)

        If isInitFont Then
            SetFontVariable(dbUtil, conn, profileXMLFile)
        End If

        If isInitDisplayAndPort Then
            SetDisplayAndPortVariable(profileXMLFile)
        End If

        SetReceiptPrinterVariableAndHeaderLogo(profileXMLFile, isDisplayErrorMessage, Not isInitReceiptPrinter)

        If isInitJobOrder Then
            SetJobOrderPropertyVariable(dbUtil, conn, profileXMLFile)
        End If

    End Sub


    ''' <summary>
    ''' Reads the DatabaseSetting section. Non-numeric log and program type entries are written back
    ''' as 0, so a profile missing those keys gains them on the first run.
    ''' </summary>
    Public Shared Sub SetDataFromXMLVariable(ByVal profileXMLFile As String)
        Dim xmlData As New AMS.Profile.Xml
        Dim strData As String
        Dim SaveToLogFileType As Integer
        Dim FrontProgramType As Integer

        xmlData.Name = profileXMLFile
        POSIPAddress = xmlData.GetValue(POSDatabaseSettingNodeName, "IPAddress", "")
        POSDBName = xmlData.GetValue(POSDatabaseSettingNodeName, "DBName", "")

        POSBackupTransactionFolder = xmlData.GetValue(POSDatabaseSettingNodeName, "BackupTransactionFolder", "")
        strData = xmlData.GetValue(POSDatabaseSettingNodeName, "FrontModuleWriteLogFile", "")
        ' Example: an entry of 1 enables logging, 2 or 0 leaves it off, and an empty entry
        ' disables it and stores 0 in the file.
        If Not IsNumeric(strData) Then
            POSSaveToLogFile = False
            xmlData.SetValue(POSDatabaseSettingNodeName, "FrontModuleWriteLogFile", "0")
        Else
            SaveToLogFileType = CInt(strData)
            If SaveToLogFileType = 1 Then
                POSSaveToLogFile = True
            Else
                POSSaveToLogFile = False
            End If
        End If

        strData = xmlData.GetValue(POSDatabaseSettingNodeName, "FrontProgramType", "")
        If Not IsNumeric(strData) Then
            POSFrontProgramFor = ProgramFor.FrontProgram
            xmlData.SetValue(POSDatabaseSettingNodeName, "FrontProgramType", "0")
        Else
            FrontProgramType = CInt(strData)
            ' Only 1 selects the production program; the value 2 falls to FrontProgram here and
            ' does not select PrintManager.
            If FrontProgramType = 1 Then
                POSFrontProgramFor = ProgramFor.ProductionProgram
            Else
                POSFrontProgramFor = ProgramFor.FrontProgram
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the DisplayAndPortSetting section into POSPortProperty and the AdVision fields,
    ''' writing defaults for a missing section or missing baud rates, then sends the default text to
    ''' the display device. It must run after SetDataFromXMLVariable, which sets POSSaveToLogFile.
    ''' </summary>
    Public Shared Sub SetDisplayAndPortVariable(ByVal profileXMLFile As String)
        Dim xmlData As New AMS.Profile.Xml
        Dim ntemp As Integer
        Dim strData As String

        xmlData.Name = profileXMLFile

        If POSSaveToLogFile Then
            WriteDataToLogFile("Set Display And Port Variable", "")
        End If

        ' A newly created section turns the change dialog on, sets every port to 0 and selects
        ' type 1 for both the pole display and the drawer.
        If Not xmlData.HasSection(POSDisplayAndPortSettingNodeName) Then
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "DisplayChangeDialogWhenPayByCash", "1")
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "DrawerPort", "0")
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayPort", "0")
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayNoLine", "0")
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayDefaultDisplayText", "")
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "SerialPortType", "1")
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "DrawerSerialPortType", "1")
        End If

        ' The fallback here is 0, but a newly written section stores 1, so the dialog is on for a
        ' fresh profile and off only when the entry holds another value.
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "DisplayChangeDialogWhenPayByCash", "0")
        If Not IsNumeric(strData) Then
            POSDisplayChangeDialog = False
        Else
            If CInt(strData) = 1 Then
                POSDisplayChangeDialog = True
            Else
                POSDisplayChangeDialog = False
            End If
        End If

        '-------------- Drawer Port-----------------------
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "DrawerPort")
        If IsNumeric(strData) Then
            POSPortProperty.DrawerPort = CInt(strData)
        Else
            POSPortProperty.DrawerPort = 0
        End If

        '---------- Pole Display
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayPort")
        If IsNumeric(strData) Then
            POSPortProperty.PoleDisplayPort = CInt(strData)
        Else
            POSPortProperty.PoleDisplayPort = 0
        End If

        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayNoLine")
        If IsNumeric(strData) Then
            POSPortProperty.PoleDisplayLineNo = CInt(strData)
        Else
            POSPortProperty.PoleDisplayLineNo = 0
        End If

        POSPortProperty.PoleDisplayDefaultDisplayText = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayDefaultDisplayText")

        ' Codes 1 to 4 select the pole display line type. A numeric code outside 1 to 4 leaves
        ' PoleDisplayPortType unchanged, while a non-numeric entry gives RS232.
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "SerialPortType")
        If IsNumeric(strData) Then
            Select Case CInt(strData)
                Case 1
                    POSPortProperty.PoleDisplayPortType = CommPortType.RS232

                Case 2
                    POSPortProperty.PoleDisplayPortType = CommPortType.RS422

                Case 3
                    POSPortProperty.PoleDisplayPortType = CommPortType.RS485

                Case 4
                    POSPortProperty.PoleDisplayPortType = CommPortType.USBPrinterPort

            End Select
        Else
            POSPortProperty.PoleDisplayPortType = CommPortType.RS232
        End If

        ' A baud rate of 0 uses the POSPort default without touching the file. An empty or
        ' non-numeric entry also uses the default and writes it back, and the drawer baud rate
        ' below follows the same rule.
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayBaudRate", "")
        If IsNumeric(strData) Then
            ntemp = CInt(strData)
            If ntemp = 0 Then
                POSPortProperty.PortBaudRate = POSPort.DEFAULT_BAUDRATE
            Else
                POSPortProperty.PortBaudRate = CInt(strData)
            End If
        Else
            POSPortProperty.PortBaudRate = POSPort.DEFAULT_BAUDRATE
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "PoleDisplayBaudRate", POSPort.DEFAULT_BAUDRATE)
        End If

        ' ================== Cash Drawer ==============================

        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "DrawerBaudRate", "")
        If IsNumeric(strData) Then
            ntemp = CInt(strData)
            If ntemp = 0 Then
                POSPortProperty.DrawerBaudRate = POSPort.DEFAULT_BAUDRATE
            Else
                POSPortProperty.DrawerBaudRate = CInt(strData)
            End If
        Else
            POSPortProperty.DrawerBaudRate = POSPort.DEFAULT_BAUDRATE
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "DrawerBaudRate", POSPort.DEFAULT_BAUDRATE)
        End If

        ' DrawerCommandFromPrinter is created empty when absent. OpenCashDrawer sends this command
        ' through the receipt printer when the drawer port is 99 and OPOS is not in use.
        If Not xmlData.HasEntry(POSDisplayAndPortSettingNodeName, "DrawerCommandFromPrinter") Then
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "DrawerCommandFromPrinter", "")
        End If
        POSPortProperty.DrawerCommandFromPrinter = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "DrawerCommandFromPrinter", "")

        ' When the drawer type entry is absent, it is created from SerialPortType, so a profile
        ' with only the pole display type uses that value for the drawer as well.
        If Not xmlData.HasEntry(POSDisplayAndPortSettingNodeName, "DrawerSerialPortType") Then
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "DrawerSerialPortType", xmlData.GetValue(POSDisplayAndPortSettingNodeName, "SerialPortType"))
        End If

        ' Codes 4, 5 and 6 all select the USB printer port and replace the DrawerPort read earlier
        ' with 100, 101 or 102, which OpenCashDrawer then passes to the USB call. Code 7 selects
        ' digital output. Example: DrawerPort 3 with type 5 ends with DrawerPort 101.
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "DrawerSerialPortType")
        If IsNumeric(strData) Then
            Select Case CInt(strData)
                Case 1
                    POSPortProperty.DrawerPortType = CommPortType.RS232

                Case 2
                    POSPortProperty.DrawerPortType = CommPortType.RS422

                Case 3
                    POSPortProperty.DrawerPortType = CommPortType.RS485

                Case 4
                    POSPortProperty.DrawerPortType = CommPortType.USBPrinterPort
                    POSPortProperty.DrawerPort = 100

                Case 5
                    POSPortProperty.DrawerPortType = CommPortType.USBPrinterPort
                    POSPortProperty.DrawerPort = 101

                Case 6
                    POSPortProperty.DrawerPortType = CommPortType.USBPrinterPort
                    POSPortProperty.DrawerPort = 102

                Case 7
                    POSPortProperty.DrawerPortType = CommPortType.DigitalOutput
            End Select
        Else
            POSPortProperty.DrawerPortType = CommPortType.RS232
        End If

        '----------------------------------AdVision -----------------
        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "HasAdVisionDisplay", "")
        ' A non-numeric entry is written back as 0 and treated as 0, so the later conversion
        ' cannot fail.
        If Not IsNumeric(strData) Then
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "HasAdVisionDisplay", "0")
            strData = "0"
        End If
        If CInt(strData) = 1 Then
            POSHasAdvisionFeature = True
        Else
            POSHasAdvisionFeature = False
        End If

        strData = xmlData.GetValue(POSDisplayAndPortSettingNodeName, "pRoMiSeAdVisionFolder", "")
        ' An empty folder entry is replaced by a fixed default path, and that path is also stored
        ' in the profile.
        If strData = "" Then
            strData = "C:\Program Files\pRoMiSe\pRoMiSeAdVision"
            xmlData.SetValue(POSDisplayAndPortSettingNodeName, "pRoMiSeAdVisionFolder", strData)
        End If
        POSAdVisionFolderPath = strData

        POSAdVisionRunning = False

        '---------------------------------------------------------------------------------
        '---------- Send Message To Display Device ------------------------------------------
        Try
            ' A failure to reach the display device is only logged, and startup continues. The
            ' catch logs even when POSSaveToLogFile is off.
            If POSSaveToLogFile Then
                WriteDataToLogFile("Display Default Text In Display Device", "")
            End If
            FrontDisplayDevice.FrontDisplayDevice.DisplayDefaultTextInDisplayDevice()
        Catch ex As Exception
            WriteDataToLogFile("DisplayDefaultTextInDisplayDevice Error : " & ex.ToString, " ")
        End Try
        '------------------------------------
    End Sub

    ''' <summary>
    ''' Reads receipt fonts from the FontSetting section and seeds a missing section with 14pt and
    ''' 16pt default font strings. FontFromRegistry converts each stored string into a Font.
    ''' </summary>
    Public Shared Sub SetFontVariable(ByVal profileXMLFile As String)
        Dim xmlData As New AMS.Profile.Xml
        Dim defaultReceiptFont As String
        Dim strData As String

        xmlData.Name = profileXMLFile
        '--------------------Font-------------------------

        If Not xmlData.HasSection(POSFontSettingNodeName) Then
            defaultReceiptFont = "BrowalliaUPC, 14pt"
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptFirstLineHeaderFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptOtherLineHeaderFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptHeaderDetailFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptProductAndPaymentFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptCashChangeFont", defaultReceiptFont)

            xmlData.SetValue(POSFontSettingNodeName, "ReceiptFooterFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptTimeInOutFont", defaultReceiptFont)

            defaultReceiptFont = "BrowalliaUPC, 16pt"
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptTableNoFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptTotalPriceFont", defaultReceiptFont)
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptTimeInOutAtFooterFont", defaultReceiptFont)
        End If

        POSReceiptFirstLineHeaderFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptFirstLineHeaderFont"))
        POSReceiptOtherLineHeaderFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptOtherLineHeaderFont"))
        POSReceiptDetailFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptHeaderDetailFont"))

        POSReceiptTableNoFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptTableNoFont"))
        POSReceiptProductAndPaymentFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptProductAndPaymentFont"))

        ' The cash change, time in and out, and footer time fonts may be empty. An empty entry is
        ' written back, and the read passes a default to GetValue: the product and payment font
        ' string, or the total price font string for the footer time font.
        strData = xmlData.GetValue(POSFontSettingNodeName, "ReceiptCashChangeFont", "")
        If strData = "" Then
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptCashChangeFont", "")
        End If
        POSReceiptCashChangeFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptCashChangeFont", xmlData.GetValue(POSFontSettingNodeName, "ReceiptProductAndPaymentFont")))

        strData = xmlData.GetValue(POSFontSettingNodeName, "ReceiptTimeInOutFont", "")
        If strData = "" Then
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptTimeInOutFont", "")
        End If
        POSReceiptTimeInOutFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptTimeInOutFont", xmlData.GetValue(POSFontSettingNodeName, "ReceiptProductAndPaymentFont")))

        strData = xmlData.GetValue(POSFontSettingNodeName, "ReceiptTimeInOutAtFooterFont", "")
        If strData = "" Then
            xmlData.SetValue(POSFontSettingNodeName, "ReceiptTimeInOutAtFooterFont", "")
        End If
        POSReceiptTimeInOutAtFooterFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptTimeInOutAtFooterFont", xmlData.GetValue(POSFontSettingNodeName, "ReceiptTotalPriceFont")))


        POSReceiptTotalPriceFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptTotalPriceFont"))

        POSReceiptFooterFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSFontSettingNodeName, "ReceiptFooterFont"))

        ' Line spacing: a non-numeric entry gives 0.75, and values above 5 are capped, so 8
        ' becomes 5. Only an upper bound is applied.
        strData = xmlData.GetValue(POSFontSettingNodeName, "ReceiptNextNoLine", "")
        If Not IsNumeric(strData) Then
            POSReceiptNextNoLine = 0.75
        Else
            POSReceiptNextNoLine = CSng(strData)
            If POSReceiptNextNoLine > 5 Then
                POSReceiptNextNoLine = 5
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads receipt fonts from the database config rows of the FontSetting group. If the read
    ''' fails or returns no rows, the XML overload runs instead and no rows are inserted.
    ''' </summary>
    Public Shared Sub SetFontVariable(ByVal dbUtil As CDBUtil, _
                                      ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                      ByVal profileXMLFile As String)
        Dim dtConfig As DataTable
        Dim fontSizeValue As String

        '--------------------Font-------------------------
        Try
            dtConfig = FrontUtilMySQL.GetFrontConfigSetting(dbUtil, conn, POSFontSettingNodeName)
        Catch ex As Exception
            dtConfig = New DataTable
        End Try

        If dtConfig.Rows.Count = 0 Then
            Call SetFontVariable(profileXMLFile)
            Exit Sub
        End If

        '-----------------------------
        fontSizeValue = "BrowalliaUPC, 14pt"
        ' Each entry missing from the rows falls back to the default string passed. The first
        ' group uses 14pt, and the table number and total price fonts use 16pt.
        POSReceiptFirstLineHeaderFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptFirstLineHeaderFont", fontSizeValue)
        POSReceiptOtherLineHeaderFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptOtherLineHeaderFont", fontSizeValue)
        POSReceiptDetailFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptHeaderDetailFont", fontSizeValue)
        POSReceiptProductAndPaymentFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptProductAndPaymentFont", fontSizeValue)

        POSReceiptFooterFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptFooterFont", fontSizeValue)

        fontSizeValue = "BrowalliaUPC, 16pt"
        POSReceiptTableNoFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptTableNoFont", fontSizeValue)

        POSReceiptTotalPriceFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptTotalPriceFont", fontSizeValue)
        ' This assignment is replaced further down, once the ReceiptTimeInOutAtFooterFont entry
        ' has been checked.
        POSReceiptTimeInOutAtFooterFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptTotalPriceFont", fontSizeValue)
        '--------------------------------------


        fontSizeValue = pRoMiSeUtil.pRoMiSeUtil.FontToDisplayString(POSReceiptProductAndPaymentFont)

        ' From here the fallback is the product and payment font, converted back to a string. A
        ' missing entry is inserted into the database as an empty row, and the font used for now
        ' is that fallback.
        If Not HasEntryNameFromConfigDataTable(dtConfig, "ReceiptCashChangeFont") Then
            FrontUtilMySQL.InsertDataToFrontConfigSetting(dbUtil, conn, POSFontSettingNodeName, "ReceiptCashChangeFont", "")
            POSReceiptCashChangeFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(fontSizeValue)
        Else
            POSReceiptCashChangeFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptCashChangeFont", fontSizeValue)
        End If

        If Not HasEntryNameFromConfigDataTable(dtConfig, "ReceiptTimeInOutFont") Then
            FrontUtilMySQL.InsertDataToFrontConfigSetting(dbUtil, conn, POSFontSettingNodeName, "ReceiptTimeInOutFont", "")
            POSReceiptTimeInOutFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(fontSizeValue)
        Else
            POSReceiptTimeInOutFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptTimeInOutFont", fontSizeValue)
        End If

        '----------------------------------------------------------------------------------

        fontSizeValue = pRoMiSeUtil.pRoMiSeUtil.FontToDisplayString(POSReceiptTotalPriceFont)

        ' The footer time font falls back to the total price font in the same way, with the
        ' missing entry inserted empty.
        If Not HasEntryNameFromConfigDataTable(dtConfig, "ReceiptTimeInOutAtFooterFont") Then
            FrontUtilMySQL.InsertDataToFrontConfigSetting(dbUtil, conn, POSFontSettingNodeName, "ReceiptTimeInOutAtFooterFont", "")
            POSReceiptTimeInOutAtFooterFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(fontSizeValue)
        Else
            POSReceiptTimeInOutAtFooterFont = SetFontFromFrontConfigDataTable(dtConfig, "ReceiptTimeInOutAtFooterFont", fontSizeValue)
        End If

        '----------------------------------------------------------------------------
        If Not HasEntryNameFromConfigDataTable(dtConfig, "ReceiptNextNoLine") Then
            ' A missing line spacing row is inserted with 0.75, and the empty string set next
            ' makes the numeric check below choose 0.75 as well.
            FrontUtilMySQL.InsertDataToFrontConfigSetting(dbUtil, conn, POSFontSettingNodeName, "ReceiptNextNoLine", "0.75")
            fontSizeValue = ""
        Else
            Dim dtRow() As DataRow
            dtRow = dtConfig.Select("EntryName = 'ReceiptNextNoLine'")
            If dtRow.Length = 0 Then
                fontSizeValue = ""
            Else
                fontSizeValue = dtRow(0)("Value")
            End If
        End If

        If Not IsNumeric(fontSizeValue) Then
            POSReceiptNextNoLine = 0.75
        Else
            POSReceiptNextNoLine = CSng(fontSizeValue)
            If POSReceiptNextNoLine > 5 Then
                POSReceiptNextNoLine = 5
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads job order fonts from the XML profile. A missing section is seeded with 14pt for the
    ''' comment and component fonts and 16pt for the rest.
    ''' </summary>
    Public Shared Sub SetJobOrderPropertyVariable(ByVal profileXMLFile As String)
        Dim xmlData As New AMS.Profile.Xml
        Dim defaultJobOrderFont As String
        Dim strData As String

        xmlData.Name = profileXMLFile

        'Job Order
        If Not xmlData.HasSection(POSJobOrderSettingNodeName) Then
            defaultJobOrderFont = "BrowalliaUPC, 14pt"
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderCommentFont", defaultJobOrderFont)
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderComponentFont", defaultJobOrderFont)

            defaultJobOrderFont = "BrowalliaUPC, 16pt"
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderHeaderFont", defaultJobOrderFont)
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderTransactionNameFont", defaultJobOrderFont)
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderDetailFont", defaultJobOrderFont)

            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderPriceSummaryFont", defaultJobOrderFont)
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderCustomerSummaryFont", defaultJobOrderFont)

        End If
        '-----------------------------------------------------------
        POSJobOrderHeaderFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderHeaderFont"))

        POSJobOrderTransactionNameFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderTransactionNameFont"))

        POSJobOrderDetailFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderDetailFont"))

        POSJobOrderCommentFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderCommentFont"))

        POSJobOrderComponentFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderComponentFont"))

        ' An empty summary entry is kept empty in the file, and the font is cloned from the detail
        ' font, so the summary font is a separate Font object from the detail font.
        strData = xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderPriceSummaryFont", "")
        If strData <> "" Then
            POSJobOrderPriceSummaryFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(strData)
        Else
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderPriceSummaryFont", "")
            POSJobOrderPriceSummaryFont = CType(POSJobOrderDetailFont.Clone, System.Drawing.Font)
        End If

        strData = xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderCustomerSummaryFont", "")
        If strData <> "" Then
            POSJobOrderCustomerSummaryFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(strData)
        Else
            xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderCustomerSummaryFont", "")
            POSJobOrderCustomerSummaryFont = CType(POSJobOrderDetailFont.Clone, System.Drawing.Font)
        End If

        ' The paper width comes from the receipt printer section, with 65 when the entry is
        ' absent.
        POSJobOrderPaperWidth = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPaperSize", 65)

    End Sub

    ''' <summary>
    ''' Loads job order fonts from a resource XML file inside the folder the database names for
    ''' tablets. An empty folder name leaves every font unchanged, and two diagnostic rows are
    ''' written through InsertErrorDetail before reading.
    ''' </summary>
    Public Shared Sub SetJobOrderFontVariableFromWebService(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim tabletResourceXMLFile As String
        tabletResourceXMLFile = Trim(FrontUtilMySQL.GetTabletResourceFolder(dbUtil, conn))
        If tabletResourceXMLFile = "" Then
            Exit Sub
        End If

        ' The file name is appended to the folder using the platform directory separator.
        tabletResourceXMLFile = tabletResourceXMLFile & System.IO.Path.DirectorySeparatorChar & "pRoMiSeFrontRes.xml"

        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(dbUtil, conn, "Tablet WebService XML Folder : " & tabletResourceXMLFile)
        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(dbUtil, conn, "Tablet WebService : Before Set Job Order Front " & clsUtilData.POSJobOrderTransactionNameFont.ToString)

        ' Any exception while reading ends the method silently. Fonts assigned before the failure
        ' keep their new values, and the rest keep their old ones.
        Try
            Dim xmlData As New AMS.Profile.Xml
            Dim defaultJobOrderFont As String
            Dim strData As String

            xmlData.Name = tabletResourceXMLFile

            'Job Order
            If Not xmlData.HasSection(POSJobOrderSettingNodeName) Then
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(dbUtil, conn, "Tablet WebService : Cannot Find Node Name " & POSJobOrderSettingNodeName)
                defaultJobOrderFont = "BrowalliaUPC, 14pt"
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderCommentFont", defaultJobOrderFont)
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderComponentFont", defaultJobOrderFont)

                defaultJobOrderFont = "BrowalliaUPC, 16pt"
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderHeaderFont", defaultJobOrderFont)
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderTransactionNameFont", defaultJobOrderFont)
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderDetailFont", defaultJobOrderFont)

                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderPriceSummaryFont", defaultJobOrderFont)
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderCustomerSummaryFont", defaultJobOrderFont)

            End If
            '-----------------------------------------------------------
            POSJobOrderHeaderFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderHeaderFont"))

            POSJobOrderTransactionNameFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderTransactionNameFont"))

            POSJobOrderDetailFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderDetailFont"))

            POSJobOrderCommentFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderCommentFont"))

            POSJobOrderComponentFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderComponentFont"))

            strData = xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderPriceSummaryFont", "")
            If strData <> "" Then
                POSJobOrderPriceSummaryFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(strData)
            Else
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderPriceSummaryFont", "")
                POSJobOrderPriceSummaryFont = CType(POSJobOrderDetailFont.Clone, System.Drawing.Font)
            End If

            strData = xmlData.GetValue(POSJobOrderSettingNodeName, "JobOrderCustomerSummaryFont", "")
            If strData <> "" Then
                POSJobOrderCustomerSummaryFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(strData)
            Else
                xmlData.SetValue(POSJobOrderSettingNodeName, "JobOrderCustomerSummaryFont", "")
                POSJobOrderCustomerSummaryFont = CType(POSJobOrderDetailFont.Clone, System.Drawing.Font)
            End If

            POSJobOrderPaperWidth = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPaperSize", 65)

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Reads job order fonts from the database, falling back to the XML overload when the
    ''' JobOrderSetting group has no rows or cannot be read. Here the header, transaction name,
    ''' detail and summary fonts default to 14pt, and the comment and component fonts to 16pt.
    ''' </summary>
    Public Shared Sub SetJobOrderPropertyVariable(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal profileXMLFile As String)
        Dim dtConfig As DataTable
        Dim defaultJobOrderFont As String
        Dim xmlData As New AMS.Profile.Xml

        Try
            dtConfig = FrontUtilMySQL.GetFrontConfigSetting(dbUtil, conn, POSJobOrderSettingNodeName)
        Catch ex As Exception
            dtConfig = New DataTable
        End Try

        If dtConfig.Rows.Count = 0 Then
            Call SetJobOrderPropertyVariable(profileXMLFile)
            Exit Sub
        End If

        '-----------------------------
        defaultJobOrderFont = "BrowalliaUPC, 14pt"

        POSJobOrderHeaderFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderHeaderFont", defaultJobOrderFont)
        POSJobOrderTransactionNameFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderTransactionNameFont", defaultJobOrderFont)
        POSJobOrderDetailFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderDetailFont", defaultJobOrderFont)
        ' A summary font without its own entry clones the detail font loaded just above, so the
        ' detail font must be set first.
        If HasEntryNameFromConfigDataTable(dtConfig, "JobOrderPriceSummaryFont") Then
            POSJobOrderPriceSummaryFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderPriceSummaryFont", defaultJobOrderFont)
        Else
            POSJobOrderPriceSummaryFont = CType(POSJobOrderDetailFont.Clone, System.Drawing.Font)
        End If

        If HasEntryNameFromConfigDataTable(dtConfig, "JobOrderCustomerSummaryFont") Then
            POSJobOrderCustomerSummaryFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderCustomerSummaryFont", defaultJobOrderFont)
        Else
            POSJobOrderCustomerSummaryFont = CType(POSJobOrderDetailFont.Clone, System.Drawing.Font)
        End If

        '----------------------------------------------------------------------------------
        defaultJobOrderFont = "BrowalliaUPC, 16pt"

        POSJobOrderCommentFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderCommentFont", defaultJobOrderFont)
        POSJobOrderComponentFont = SetFontFromFrontConfigDataTable(dtConfig, "JobOrderComponentFont", defaultJobOrderFont)

        ' The paper width still comes from the profile XML, not from the database.
        xmlData.Name = profileXMLFile
        POSJobOrderPaperWidth = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPaperSize", 65)

    End Sub

    ''' <summary>
    ''' Uses the first row whose EntryName equals entryName; the name is passed through
    ''' ReplaceSuitableStringForSQL before it is quoted in the filter. With no match, defaultValue
    ''' is converted instead, so a missing JobOrderHeaderFont row yields the default font string's
    ''' Font.
    ''' </summary>
    Private Shared Function SetFontFromFrontConfigDataTable(ByVal dtConfig As DataTable, ByVal entryName As String, ByVal defaultValue As String) As System.Drawing.Font
        Dim dtRow() As DataRow
        Dim strValue As String
        dtRow = dtConfig.Select("EntryName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(entryName) & "'")
        If dtRow.Length = 0 Then
            strValue = defaultValue
        Else
            strValue = dtRow(0)("Value")
        End If
        Return pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(strValue)
    End Function

    ''' <summary>
    ''' True when any config row has the given EntryName. Callers use it to decide between inserting
    ''' a missing entry and using a fallback font.
    ''' </summary>
    Private Shared Function HasEntryNameFromConfigDataTable(ByVal dtConfig As DataTable, ByVal entryName As String) As Boolean
        Dim dtRow() As DataRow
        dtRow = dtConfig.Select("EntryName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(entryName) & "'")
        If dtRow.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Appends one HeaderLogo_Data for saleMode to POSHeaderLogoData. With no entry in the profile,
    ''' the sale mode shares the sale mode 1 logo through CopyNewLogoForSaleMode, or gets an empty
    ''' logo when the search finds no sale mode 1 entry. SetReceiptPrinterVariableAndHeaderLogo
    ''' calls it for sale mode 1 first, so modes 2 to 4 can find that entry.
    ''' </summary>
    Private Shared Sub AddNewHeaderLogoFromXMLFile(ByVal xmlData As AMS.Profile.Xml, ByVal logoEntryName As String, ByVal saleMode As Integer)
        Dim ImageLogo As Image
        Dim ImageLogoPath As String
        Dim ImageName As String
        Dim HeaderLogoData As HeaderLogo_Data
        Dim SameSaleModeFound As Boolean
        Dim ex As Exception
        Dim LastFoundSlash As Integer
        ' An entry that exists but is empty still gets its own element with no image, instead of
        ' sharing the sale mode 1 logo.
        If xmlData.HasEntry(POSReceiptPrinterSettingNodeName, logoEntryName) Then
            ImageLogoPath = xmlData.GetValue(POSReceiptPrinterSettingNodeName, logoEntryName, "")
        Else
            ' The array grows before the search, so the loop also visits the new, still unset last
            ' slot.
            ReDim Preserve POSHeaderLogoData(POSHeaderLogoData.Length)
            ' Add HeaderLogoSetting for this sale mode that shares the logo of sale mode 1
            For Each HeaderLogoData In POSHeaderLogoData
                If HeaderLogoData.SaleMode = 1 Then
                    POSHeaderLogoData(POSHeaderLogoData.Length - 1) = HeaderLogo_Data.CopyNewLogoForSaleMode(saleMode, HeaderLogoData)
                    SameSaleModeFound = True
                End If
            Next
            ' Exit function if Has same saleMode
            If SameSaleModeFound Then
                Return
            End If

            ' If Sale Mode Not Found, set new one with No logo
            POSHeaderLogoData(POSHeaderLogoData.Length - 1) = HeaderLogo_Data.NewHeaderLogoData(saleMode, Nothing, "", "")
            Return
        End If

        ' A path whose image cannot be loaded is cleared, so the element is stored with no image
        ' and no name instead of raising an error.
        If ImageLogoPath <> "" Then
            Try
                ImageLogo = System.Drawing.Image.FromFile(ImageLogoPath)
            Catch ex
                ' Image Logo File Not Found
                ImageLogo = Nothing
                ImageLogoPath = ""
            End Try
        Else
            ImageLogo = Nothing
        End If

        ' The image name is the text after the last directory separator, and a path without one
        ' gives an empty name. Example: with the separator /, the path logos/head.bmp gives
        ' head.bmp.
        If ImageLogoPath <> "" Then
            LastFoundSlash = InStrRev(ImageLogoPath, System.IO.Path.DirectorySeparatorChar)
            If LastFoundSlash > 0 Then
                ImageName = Mid(ImageLogoPath, LastFoundSlash + 1)
            Else
                ImageName = ""
            End If
        Else
            ImageName = ""
        End If

        ' Elements are appended in call order, so for a freshly emptied array the indexes follow
        ' sale modes 1 to 4.
        ReDim Preserve POSHeaderLogoData(POSHeaderLogoData.Length)
        POSHeaderLogoData(POSHeaderLogoData.Length - 1) = HeaderLogo_Data.NewHeaderLogoData(saleMode, ImageLogo, ImageLogoPath, ImageName)

    End Sub

    ''' <summary>
    ''' Builds POSReceiptPrinter from the ReceiptPrinterSetting section and reloads the header
    ''' logos. Unless notSetPrinter is True, it also validates printers, prepares OPOS for printer
    ''' type 2 and configures the custom receipt printer. A missing section is seeded with printer
    ''' type 1 and a paper size of 62.
    ''' </summary>
    Public Shared Sub SetReceiptPrinterVariableAndHeaderLogo(ByVal profileXMLFile As String, ByVal isDisplayError As Boolean, ByVal notSetPrinter As Boolean)
        Dim xmlData As New AMS.Profile.Xml
        Dim tmpPrinterType As Integer

        xmlData.Name = profileXMLFile

        POSReceiptPrinter = New ReceiptPrinterDetail_Data

        If Not xmlData.HasSection(POSReceiptPrinterSettingNodeName) Then
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptLogoPath", "")
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterType", 1)
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterName", "")
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptMarginLeft", 0)
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptMarginTop", 0)
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptPaperSize", 62)
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptPaperHeight", 0)
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "PrinterFontCodePage", 0)
        End If

        ' The logo array is emptied on every call, so reloading never stacks duplicate sale-mode
        ' entries. The earlier images are disposed first, which releases their files.
        If Not POSHeaderLogoData Is Nothing Then
            For Each HeaderLogoData As HeaderLogo_Data In POSHeaderLogoData
                If Not HeaderLogoData.HeaderLogo Is Nothing Then
                    HeaderLogoData.HeaderLogo.Dispose()
                End If
            Next
        End If
        ReDim POSHeaderLogoData(-1)
        Call AddNewHeaderLogoFromXMLFile(xmlData, "ReceiptLogoPath", 1)
        Call AddNewHeaderLogoFromXMLFile(xmlData, "ReceiptLogoPathSaleMode" & 2, 2)
        Call AddNewHeaderLogoFromXMLFile(xmlData, "ReceiptLogoPathSaleMode" & 3, 3)
        Call AddNewHeaderLogoFromXMLFile(xmlData, "ReceiptLogoPathSaleMode" & 4, 4)

        ' Printer type 0 is stored back as 1. Type 1 uses the configured printer name; any other
        ' type leaves the name empty here, so SetPOSReceiptPrinter later picks the default
        ' printer.
        tmpPrinterType = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterType", 1)
        If tmpPrinterType = 0 Then
            xmlData.SetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterType", 1)
            tmpPrinterType = 1
        End If

        If tmpPrinterType = 1 Then
            POSReceiptPrinter.PrinterName = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterName", "")
        Else
            POSReceiptPrinter.PrinterName = ""
        End If
        POSReceiptPrinter.MarginLeft = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptMarginLeft", 0)
        POSReceiptPrinter.MarginTop = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptMarginTop", 0)
        POSReceiptPrinter.PaperWidth = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPaperSize", 62)
        ' OPOS printing stays off unless the type 2 branch below gets an OPOS object, and it also
        ' stays off when printers are not set up.
        POSPrintReceiptFromOPOS = False

        If Not notSetPrinter Then
            Call SetPOSReceiptPrinter(isDisplayError, POSReceiptPrinter)

            If tmpPrinterType = 2 Then
                ' Runs after the logos are loaded because it takes the sale mode 1 logo path from
                ' POSHeaderLogoData.
                Call InitialOPOSReceiptPrinter(profileXMLFile)

                OPOSPrinterCodePage = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "PrinterFontCodePage", 0)
                OPOSDrawerName = xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterName") & "Drawer"

                If OPOSReceiptPrinter Is Nothing Then
                    POSPrintReceiptFromOPOS = False
                Else
                    POSPrintReceiptFromOPOS = True
                End If

            End If
        End If

        If Not notSetPrinter Then
            ' The custom receipt printer is configured only when its own section exists; otherwise
            ' POSCustomReceiptPrinter and its fonts keep any earlier values.
            If xmlData.HasSection(POSCustomReceiptPrinterSettingNodeName) Then
                POSCustomReceiptPrinter = New ReceiptPrinterDetail_Data
                POSCustomReceiptPrinter.PrinterName = xmlData.GetValue(POSCustomReceiptPrinterSettingNodeName, "CustomReceiptPrinterName")
                POSCustomReceiptPrinter.MarginLeft = xmlData.GetValue(POSCustomReceiptPrinterSettingNodeName, "CustomReceiptMarginLeft", 0)
                POSCustomReceiptPrinter.MarginTop = xmlData.GetValue(POSCustomReceiptPrinterSettingNodeName, "CustomReceiptMarginTop", 0)
                POSCustomReceiptPrinter.PaperWidth = xmlData.GetValue(POSCustomReceiptPrinterSettingNodeName, "CustomReceiptPaperSize", 197)

                POSCustomPrintCompanyAddrFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSCustomReceiptPrinterSettingNodeName, "CustomCompanyAddressFont"))
                POSCustomPrintCompanyNameFont = pRoMiSeUtil.pRoMiSeUtil.FontFromRegistry(xmlData.GetValue(POSCustomReceiptPrinterSettingNodeName, "CustomCompanyNameFont"))

                SetPOSCustomReceiptPrinter()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Releases any previous OPOS printer, then creates a new one for the configured printer name
    ''' with the sale mode 1 logo path. Each loaded header logo image is disposed during the scan,
    ''' and the OPOS printer receives the logo as a path.
    ''' </summary>
    Public Shared Sub InitialOPOSReceiptPrinter(ByVal profileXMLFile As String)
        Dim xmlData As New AMS.Profile.Xml
        xmlData.Name = profileXMLFile
        If Not OPOSReceiptPrinter Is Nothing Then
            Call POSOPOSPrintUtil.ReceiptPrintUtil.ReleaseOPOSPrinter(OPOSReceiptPrinter)
        End If

        Dim SaleModeHeaderLogoPath As String = ""

        For Each HeaderLogoData As HeaderLogo_Data In POSHeaderLogoData
            If HeaderLogoData.SaleMode = 1 Then
                SaleModeHeaderLogoPath = HeaderLogoData.HeaderLogoPath
            End If
            If Not HeaderLogoData.HeaderLogo Is Nothing Then
                HeaderLogoData.HeaderLogo.Dispose()
            End If
        Next

        OPOSReceiptPrinter = POSOPOSPrintUtil.ReceiptPrintUtil.InitializeOPOSReceiptPrinter(xmlData.GetValue(POSReceiptPrinterSettingNodeName, "ReceiptPrinterName"), SaleModeHeaderLogoPath)

    End Sub

    ''' <summary>
    ''' Loads the magnetic reader settings first, then builds the staff text barcode settings. A
    ''' failed read hands an empty table to the builder instead of raising an error.
    ''' </summary>
    Public Shared Sub SetStaffTextBarCodeReadingSettingProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        '-----------------------------------------Get Magnetic Reader -------------------------
        SetMagneticReaderProperty(dbUtil, conn)

        Dim dtStaffTextBarcode As DataTable
        Try
            dtStaffTextBarcode = FrontUtilMySQL.GetStaffTextBarCodeReaderProperty(dbUtil, conn)
        Catch ex As Exception
            dtStaffTextBarcode = New DataTable
        End Try

        POSStaffBarCodeReaderSetting = pRoMiSeUtil.pRoMiSeUtil.SetStaffTextBarCodeReadingSettingData(dtStaffTextBarcode)

    End Sub

    ''' <summary>
    ''' A failed read passes an empty table to SetBarCodeReadingSettingData instead of raising an
    ''' error.
    ''' </summary>
    Public Shared Sub SetBarCodeReadingSettingProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim dtBarcode As DataTable
        Try
            dtBarcode = FrontUtilMySQL.GetMaterialBarCodeReadingSetting(dbUtil, conn)
        Catch ex As Exception
            dtBarcode = New DataTable
        End Try
        POSBarcodeReadingSetting = pRoMiSeUtil.pRoMiSeUtil.SetBarCodeReadingSettingData(dtBarcode)
    End Sub
    Public Shared Sub SetMagneticReaderProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim dtMagnetic As DataTable
        Try
            dtMagnetic = FrontUtilMySQL.GetMagneticCardReaderProperty(dbUtil, conn)
        Catch ex As Exception
            dtMagnetic = New DataTable
        End Try
        Call SetMagneticReaderPropertyFromDataTable(dtMagnetic)
    End Sub

    ''' <summary>
    ''' Only the first row is used. No rows gives defaults of empty delimiters, track 0, reading
    ''' type 1, start position 1, end position 0 and position from back 0. DBNull delimiters become
    ''' empty strings, and the numeric columns are passed as stored.
    ''' </summary>
    Private Shared Sub SetMagneticReaderPropertyFromDataTable(ByVal dtMagnetic As DataTable)
        If dtMagnetic.Rows.Count = 0 Then
            POSMagneticReaderProperty = MagneticReaderProperty.NewMagneticRederData("", 0, 1, 1, 0, 0, "")
            Exit Sub
        End If

        Dim TrackDelimiterChar As String
        Dim EndDataDelimiter As String

        If Not IsDBNull(dtMagnetic.Rows(0)("TrackDelimiterCharacter")) Then
            TrackDelimiterChar = dtMagnetic.Rows(0)("TrackDelimiterCharacter")
        Else
            TrackDelimiterChar = ""
        End If


        If Not IsDBNull(dtMagnetic.Rows(0)("EndDataDelimiter")) Then
            EndDataDelimiter = dtMagnetic.Rows(0)("EndDataDelimiter")
        Else
            EndDataDelimiter = ""
        End If

        POSMagneticReaderProperty = MagneticReaderProperty.NewMagneticRederData(TrackDelimiterChar, dtMagnetic.Rows(0)("DataTrackNo"), dtMagnetic.Rows(0)("MagneticReadingType"), dtMagnetic.Rows(0)("StartDataPosition"), dtMagnetic.Rows(0)("EndDataPosition"), dtMagnetic.Rows(0)("PositionFromBack"), EndDataDelimiter)

    End Sub

    ''' <summary>
    ''' Get ProgramFunction Enumeration From Get Integer Number
    ''' </summary>
    ''' <param name="posFunction">Interger Number represent for ProgramFunction type</param>
    ''' <returns>ProgramFunction object</returns>
    ''' <remarks></remarks>
    Public Shared Function GetComputerPOSFunction(ByVal posFunction As Integer) As ProgramFunction
        ' Maps 1, 2 and 3; any other number, including 0, falls back to POSFunction.
        Select Case posFunction
            Case 1
                Return ProgramFunction.POSFunction
            Case 2
                Return ProgramFunction.KeyInFunction
            Case 3
                Return ProgramFunction.KDSFunction
            Case Else
                Return ProgramFunction.POSFunction
        End Select
    End Function

    ''' <summary>
    ''' Set POSComputerProperty Variable and PayType Available for this POS Computer
    ''' </summary>
    ''' <param name="dbUtil">Main Connection Class</param>
    ''' <param name="conn">SQL ADO.net Connection Class</param>
    ''' <param name="computerID">ComputerID</param>
    ''' <param name="staffID">staffID . . . </param>
    ''' <returns>False If Computer Property Not Found, Otherwise return True (Get Computer Property Success)</returns>
    ''' <remarks></remarks>
    Public Shared Function SetPOSComputerPropertyAndPaymentAvailable(ByVal dbUtil As CDBUtil, _
                         ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                         ByVal computerID As Integer, _
                         ByVal staffID As Integer) As Boolean
        Return SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, computerID, staffID, ProgramFor.FrontProgram)
    End Function

    ''' <summary>
    ''' Loads the computer row and everything that depends on it or on the staff member: fast pay
    ''' flag, payment buttons, the pay types this staff member may use, default payment, enabled
    ''' discount types, discount order, card and barcode readers, culture string, other income
    ''' settings and QR print config. Returns False, with no field changed, when the computer is
    ''' unknown.
    ''' </summary>
    Public Shared Function SetPOSComputerPropertyAndPaymentAvailable(ByVal dbUtil As CDBUtil, _
                         ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                         ByVal computerID As Integer, _
                         ByVal staffID As Integer, ByVal setFromProgram As ProgramFor) As Boolean

        Dim dtComputer As DataTable
        dtComputer = POSDBSQLFront.POSUtilSQL.GetComputerProperty(dbUtil, conn, computerID)

        If dtComputer.Rows.Count = 0 Then
            Return False
        End If

        POSComputerID = computerID

        POSComputerProperty = dtComputer.Rows(0)

        POSFunction = GetComputerPOSFunction(dtComputer.Rows(0)("POSFunction"))

        ' A ShowFastPayButton value of 1 turns the fast pay button on; any other value turns it
        ' off.
        If POSComputerProperty("ShowFastPayButton") = 1 Then
            POSShowFastPayment = True
        Else
            POSShowFastPayment = False
        End If

        dtPOSPaymentAmountButton = FrontUtilMySQL.ListPaymentAmountButton(dbUtil, conn)

        '--------------------------PayType Property --------------------------------------------
        '---------------------------------MULTI PAY ----------------------------
        Dim tempPayTyped As String

        ' PayTypeAvailable is trimmed, and its first and last characters are removed when it is
        ' longer than two characters. Example: ,1,2,3, becomes 1,2,3. A null or shorter value
        ' becomes -1, which is passed to ListAvailablePayment in place of a list.
        If Not IsDBNull(dtComputer.Rows(0)("PayTypeAvailable")) Then
            tempPayTyped = Trim(dtComputer.Rows(0)("PayTypeAvailable"))
            If Len(tempPayTyped) > 2 Then
                tempPayTyped = Mid(tempPayTyped, 2, Len(tempPayTyped) - 2)
            Else
                tempPayTyped = "-1"
            End If
        Else
            tempPayTyped = "-1"
        End If


        '--------------------------Staff Active Function--------------------------------------
        ' 1 - Function and Subfunction allow all payment
        ' 2 - Function and Subfunction allow only normal payment
        ' 3 - Function and Subfunction allow only other payment
        ' Other - No function found, allow all payment


        Dim NoFunctionAllowedInSubFunction As Integer
        ' The first matching permission wins, checked in the order all, normal only, other only. A
        ' staff member holding none of them is treated as allowed all payments.
        If POSDBSQLFront.POSUtilSQL.IsStaffHasThisPermission(dbUtil, conn, staffID, "POSPayment_AllowAllPayment") Then
            NoFunctionAllowedInSubFunction = 1
        ElseIf POSDBSQLFront.POSUtilSQL.IsStaffHasThisPermission(dbUtil, conn, staffID, "POSPayment_AllowOnlyNormalPayment") Then
            NoFunctionAllowedInSubFunction = 2
        ElseIf POSDBSQLFront.POSUtilSQL.IsStaffHasThisPermission(dbUtil, conn, staffID, "POSPayment_AllowOnlyOtherPayment") Then
            NoFunctionAllowedInSubFunction = 3
        End If

        If NoFunctionAllowedInSubFunction = 0 Then
            NoFunctionAllowedInSubFunction = 1
        End If


        ' The pay type list depends on the current language ID, so the language must be set before
        ' this call.
        dtPOSPayType = FrontUtilMySQL.ListAvailablePayment(dbUtil, conn, tempPayTyped, POSLanguageFunction.POSLangID, NoFunctionAllowedInSubFunction)

        ' is Has deplicate payment remove Second one
        RemoveRepeatPaymentGroup(dtPOSPayType)

        POSDefaultPayment = dtComputer.Rows(0)("PayTypeDefault")
        If POSDefaultPayment > 9 Then
            POSDefaultPayment = 1 ' Cash
        End If

        '----------------------- Calculate Discount Order and Last Step  ---------------------------------
        tempPayTyped = dtComputer.Rows(0)("DiscountTypeAvailable")

        ' Check First element of string always = "-1"
        tempPayTyped = Mid(tempPayTyped, 2, Len(tempPayTyped) - 1)
        ' The first character of DiscountTypeAvailable is dropped and the rest is split on commas;
        ' empty or non-numeric items are skipped. Example: ,1,4 gives Member_Staff, Employe and
        ' Voucher.
        Dim lstItem() As String = Split(tempPayTyped, ",")

        ReDim POSAvailableDiscountType(-1)
        For i As Integer = 0 To lstItem.Length - 1
            If lstItem(i) <> "" AndAlso IsNumeric(lstItem(i)) Then
                ReDim Preserve POSAvailableDiscountType(POSAvailableDiscountType.Length)
                Select Case CInt(lstItem(i))
                    Case 1
                        POSAvailableDiscountType(POSAvailableDiscountType.Length - 1) = DiscountType.Member_Staff
                        ReDim Preserve POSAvailableDiscountType(POSAvailableDiscountType.Length)
                        POSAvailableDiscountType(POSAvailableDiscountType.Length - 1) = DiscountType.Employe

                    Case 2
                        POSAvailableDiscountType(POSAvailableDiscountType.Length - 1) = DiscountType.Coupon

                    Case 3
                        POSAvailableDiscountType(POSAvailableDiscountType.Length - 1) = DiscountType.Other

                    Case 4
                        POSAvailableDiscountType(POSAvailableDiscountType.Length - 1) = DiscountType.Voucher

                End Select

            End If
        Next

        '-------------- Check All Discount has in Calculate Discount Order --------------
        Dim dtTemp As DataTable

        dtTemp = FrontUtilMySQL.GetDiscountPriority(dbUtil, conn)

        '-------------- Load Calculate Discount Order and last step --------------
        Dim count As Integer = 0

        ' Rows from GetDiscountPriority are taken in the order returned. Member/StaffDiscount
        ' fills two slots, Member_Staff then Employe, so count advances twice for that row.
        ReDim CalculateDiscountPriority(-1)

        For i As Integer = 0 To dtTemp.Rows.Count - 1

            ReDim Preserve CalculateDiscountPriority(count)

            Select Case dtTemp.Rows(i)("DiscountName")

                Case "VoucherDiscount"
                    CalculateDiscountPriority(count) = DiscountType.Voucher

                Case "Member/StaffDiscount"
                    CalculateDiscountPriority(count) = DiscountType.Member_Staff
                    count = count + 1
                    ReDim Preserve CalculateDiscountPriority(count)
                    CalculateDiscountPriority(count) = DiscountType.Employe

                Case "CouponDiscount"
                    CalculateDiscountPriority(count) = DiscountType.Coupon

                Case "OtherDiscount"
                    CalculateDiscountPriority(count) = DiscountType.Other

            End Select
            count = count + 1

        Next

        '------------- Check all discount has in CalculateDiscountPriority if not add it
        Call CheckHasAllDiscountInDiscountPriority()


        '------------------------------------- Set Magnetic Reader Setting -------------------------------
        Call SetMagneticReaderProperty(dbUtil, conn)

        Call SetBarCodeReadingSettingProperty(dbUtil, conn)

        Call SetStaffTextBarCodeReadingSettingProperty(dbUtil, conn)

        ' The culture string is looked up for the POSLangID current at this point.
        Call SetCurrentLangCultureString(dbUtil, conn)

        Call GetAndCheckOtherIncomeTypeSetting(dbUtil, conn)

        POSPrintQRConfig = PrintQRConfig_Data.NewQRConfig(FrontUtilMySQL.GetPrintQRConfig(dbUtil, conn))

        Return True

    End Function

    ''' <summary>
    ''' Makes sure the optional columns exist before callers read them. Added columns are filled
    ''' with 0, except CalculateIncludeServiceCharge, which gets 1. An empty table returns early and
    ''' is left without the added columns.
    ''' </summary>
    Private Shared Sub GetAndCheckOtherIncomeTypeSetting(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        POSOtherIncomeSetting = FrontUtilMySQL.GetOtherIncomeSetting(dbUtil, conn)

        If POSOtherIncomeSetting.Rows.Count = 0 Then
            Exit Sub
        End If

        If Not POSOtherIncomeSetting.Columns.Contains("AmountOrPercent") Then
            POSOtherIncomeSetting.Columns.Add("AmountOrPercent", System.Type.GetType("System.Int32"))
            For m As Integer = 0 To POSOtherIncomeSetting.Rows.Count - 1
                POSOtherIncomeSetting.Rows(m)("AmountOrPercent") = 0
            Next
        End If

        If Not POSOtherIncomeSetting.Columns.Contains("CalculateIncludeServiceCharge") Then
            POSOtherIncomeSetting.Columns.Add("CalculateIncludeServiceCharge", System.Type.GetType("System.Int32"))

            For m As Integer = 0 To POSOtherIncomeSetting.Rows.Count - 1
                POSOtherIncomeSetting.Rows(m)("CalculateIncludeServiceCharge") = 1
            Next
        End If

        If Not POSOtherIncomeSetting.Columns.Contains("NotCalculateWhenOverPrice") Then
            POSOtherIncomeSetting.Columns.Add("NotCalculateWhenOverPrice", System.Type.GetType("System.Int32"))
            For m As Integer = 0 To POSOtherIncomeSetting.Rows.Count - 1
                POSOtherIncomeSetting.Rows(m)("NotCalculateWhenOverPrice") = 0
            Next
        End If

        If Not POSOtherIncomeSetting.Columns.Contains("ForPayTypeID") Then
            POSOtherIncomeSetting.Columns.Add("ForPayTypeID", System.Type.GetType("System.Int32"))
            For m As Integer = 0 To POSOtherIncomeSetting.Rows.Count - 1
                POSOtherIncomeSetting.Rows(m)("ForPayTypeID") = 0
            Next
        End If

    End Sub

    ''' <summary>
    ''' Among rows whose PayTypeID is -1, keeps only the first row of each PayTypeGroupID and
    ''' removes later ones; other rows are untouched. Example: rows (-1, group 5), (3, group 0) and
    ''' (-1, group 5) lose the third row.
    ''' </summary>
    Private Shared Sub RemoveRepeatPaymentGroup(ByRef dtPayment As DataTable)
        Dim m As Integer
        Dim countPayType As Integer

        'Multi Pay Type Section
        '--------------------------Check PayType Deplicate -----------------------------
        'Remove Repeated Currency (For Multi Currency Feature)

        For countPayType = 0 To dtPayment.Rows.Count - 1
            ' A For bound is fixed on entry, so after removals this check stops the loop before it
            ' reads past the shrunken table; the inner loop has the same guard.
            If countPayType >= dtPayment.Rows.Count Then
                Exit For
            End If

            If dtPayment.Rows(countPayType)("PayTypeID") = -1 Then

                For m = countPayType + 1 To dtPayment.Rows.Count - 1
                    If m >= dtPayment.Rows.Count Then
                        Exit For
                    End If

                    If dtPayment.Rows(m)("PayTypeID") = -1 And _
                       dtPayment.Rows(m)("PayTypeGroupID") = dtPayment.Rows(countPayType)("PayTypeGroupID") Then
                        dtPayment.Rows.RemoveAt(m)
                        ' Stepping back one index makes the next pass check the row that moved up
                        ' into position m.
                        m = m - 1 ' Reset m when a record is removed
                    End If
                Next

            End If

        Next
    End Sub


    ''' <summary>
    ''' Makes sure each of the five discount types appears in CalculateDiscountPriority. A missing
    ''' Voucher is inserted at index 0 by shifting everything right, and the other missing types are
    ''' appended in the order Member_Staff, Employe, Coupon, Other. Example: [Coupon] becomes
    ''' [Voucher, Coupon, Member_Staff, Employe, Other].
    ''' </summary>
    Private Shared Sub CheckHasAllDiscountInDiscountPriority()

        Dim hasVoucher As Boolean
        Dim hasMember As Boolean
        Dim hasEmp As Boolean
        Dim hasCoupon As Boolean
        Dim hasOther As Boolean

        '----------- Check All Discount has in Discount Priority
        Dim index As Integer

        hasVoucher = False
        hasCoupon = False
        hasMember = False
        hasOther = False
        hasEmp = False

        For index = 0 To CalculateDiscountPriority.Length - 1
            Select Case CalculateDiscountPriority(index)
                Case DiscountType.Voucher
                    hasVoucher = True
                Case DiscountType.Member_Staff
                    hasMember = True
                Case DiscountType.Employe
                    hasEmp = True
                Case DiscountType.Coupon
                    hasCoupon = True
                Case DiscountType.Other
                    hasOther = True
            End Select
        Next

        If hasVoucher = False Then
            ReDim Preserve CalculateDiscountPriority(CalculateDiscountPriority.Length)

            ' Copies from the end toward the start, so no element is overwritten before it has
            ' been moved.
            For index = CalculateDiscountPriority.Length - 1 To 1 Step -1
                CalculateDiscountPriority(index) = CalculateDiscountPriority(index - 1)
            Next

            CalculateDiscountPriority(0) = DiscountType.Voucher
        End If

        If hasMember = False Then
            ReDim Preserve CalculateDiscountPriority(CalculateDiscountPriority.Length)
            CalculateDiscountPriority(CalculateDiscountPriority.Length - 1) = DiscountType.Member_Staff
        End If

        If hasEmp = False Then
            ReDim Preserve CalculateDiscountPriority(CalculateDiscountPriority.Length)
            CalculateDiscountPriority(CalculateDiscountPriority.Length - 1) = DiscountType.Employe
        End If

        If hasCoupon = False Then
            ReDim Preserve CalculateDiscountPriority(CalculateDiscountPriority.Length)
            CalculateDiscountPriority(CalculateDiscountPriority.Length - 1) = DiscountType.Coupon
        End If

        If hasOther = False Then
            ReDim Preserve CalculateDiscountPriority(CalculateDiscountPriority.Length)
            CalculateDiscountPriority(CalculateDiscountPriority.Length - 1) = DiscountType.Other
        End If
    End Sub

    ''' <summary>
    ''' Reads the main property table and applies it; the result is True whenever
    ''' SetPOSMainPropertyFromDataTable completes.
    ''' </summary>
    Public Shared Function SetPOSMainProperty(ByVal dbUtil As CDBUtil, _
                                              ByVal conn As MySql.Data.MySqlClient.MySqlConnection) As Boolean
        Dim dtMainProperty As DataTable

        dtMainProperty = POSDBSQLFront.POSUtilSQL.GetMainProperty(dbUtil, conn)

        Return SetPOSMainPropertyFromDataTable(dtMainProperty)
    End Function

    ''' <summary>
    ''' With no rows, a detached new row holding a few defaults is used, so its other columns read
    ''' as DBNull or their column defaults. Columns that may be missing are read inside Try blocks
    ''' that fall back to no rounding or 0.
    ''' </summary>
    Private Shared Function SetPOSMainPropertyFromDataTable(ByVal dtMainProperty As DataTable) As Boolean


        ' ============== If Dont Have Main Property, Create New one =======
        If dtMainProperty.Rows.Count > 0 Then

            POSMainProperty = dtMainProperty.Rows(0)

        Else
            '------------ Create Default Values------------------
            POSMainProperty = dtMainProperty.NewRow


            POSMainProperty("EachDiscountRoundType") = 0
            POSMainProperty("TotalDiscountRoundType") = 1
            POSMainProperty("ProductPriceRoundType") = 0

            POSMainProperty("FrontSystemType") = 0
            POSMainProperty("CalculateVATWhenFreeBill") = 1
            POSMainProperty("YearSetting") = 0
            POSMainProperty("BrandID") = 0
        End If

        POSDisplayYear = POSMainProperty("YearSetting")

        ' Per-item discount rounding is always set to none; the EachDiscountRoundType column feeds
        ' POSDiscountRoundType instead.
        POSEachDiscountRoundType = RoundType.No_Rounding
        POSDiscountRoundType = SetRoundingTypeVariable(POSMainProperty("EachDiscountRoundType"))
        Try
            POSServiceChargeRoundType = SetRoundingTypeVariable(POSMainProperty("ServiceChargeRoundType"))
        Catch ex As Exception
            POSServiceChargeRoundType = RoundType.No_Rounding
        End Try

        Try
            POSVATRoundType = SetRoundingTypeVariable(POSMainProperty("VATRoundType"))
        Catch ex As Exception
            POSVATRoundType = RoundType.No_Rounding
        End Try

        Try
            POSNoDigitForRoundingDecimal = POSMainProperty("DigitForRoundingDecimal")
        Catch ex As Exception
            POSNoDigitForRoundingDecimal = 0
        End Try
        POSNoDigitForVATRoundingDecimal = 0
        Try
            POSNoDecimalDigitForCalculateVAT = POSMainProperty("NoDecimalDigitForCalculateVAT")
        Catch ex As Exception
            POSNoDecimalDigitForCalculateVAT = 0
        End Try

        POSTotalTransactionRoundType = SetRoundingTypeVariable(POSMainProperty("TotalDiscountRoundType"))
        POSProductPriceRoundType = SetRoundingTypeVariable(POSMainProperty("ProductPriceRoundType"))

        ' Values other than 0, 1 and 2 leave POSCalculateVATWhenFreeBill at its previous value.
        Select Case POSMainProperty("CalculateVATWhenFreeBill")
            Case 0
                POSCalculateVATWhenFreeBill = CalculateVATWhenFreeBill.HaveNoVATFreeBill
            Case 1
                POSCalculateVATWhenFreeBill = CalculateVATWhenFreeBill.HaveVATFreeBill
            Case 2
                POSCalculateVATWhenFreeBill = CalculateVATWhenFreeBill.Ask
        End Select

        Try
            Select Case POSMainProperty("CalculateVATAfterRounding")
                Case 1
                    POSCalculateVATAfterRounding = True
                Case Else
                    POSCalculateVATAfterRounding = False
            End Select
        Catch ex As Exception
            POSCalculateVATAfterRounding = False
        End Try

        Try
            If POSMainProperty("UseLockTableFunction") = 1 Then
                POSUseLockTableFunction = True
            Else
                POSUseLockTableFunction = False
            End If
        Catch ex As Exception
            POSUseLockTableFunction = False
        End Try

        ' The Try below stops at the first column that fails, so every format after it keeps its
        ' default. Empty results are then replaced by the built-in formats.
        StringFormat_Price = ""
        StringFormat_Amount = ""
        StringFormat_Date = ""
        StringFormat_Time = ""

        StringFormat_CurrencySymbol = "฿"
        StringFormat_CurrencyCode = "BHT"
        StringFormat_CurrencyName = "Baht"

        Try
            StringFormat_Price = POSMainProperty("CurrencyFormat")
            StringFormat_Amount = POSMainProperty("QtyFormat")
            StringFormat_Date = POSMainProperty("DateFormat")
            StringFormat_Time = POSMainProperty("TimeFormat")
            StringFormat_CurrencySymbol = POSMainProperty("CurrencySymbol")
            StringFormat_CurrencyCode = POSMainProperty("CurrencyCode")
            StringFormat_CurrencyName = POSMainProperty("CurrencyName")
        Catch ex As Exception

        End Try

        If StringFormat_Price = "" Then
            StringFormat_Price = "#,##0.00"
        End If

        If StringFormat_Amount = "" Then
            StringFormat_Amount = "#,##0.##"
        End If

        If StringFormat_Date = "" Then
            StringFormat_Date = "dd MMMM yyyy"
        End If

        If StringFormat_Time = "" Then
            StringFormat_Time = "HH:mm:ss"
        End If

        ' Date and time formats are combined first, and FullDateTimeFormat overrides the result
        ' when it can be read. An empty override falls back to the combination again, which with
        ' the defaults is dd MMMM yyyy HH:mm:ss.
        StringFormat_DateTime = StringFormat_Date & " " & StringFormat_Time

        StringFormat_PrintReceiptDateTime = "dd/MM/yyyy HH:mm"
        StringFormat_PrintReceiptDate = "dd/MM/yyyy"

        Try
            StringFormat_DateTime = POSMainProperty("FullDateTimeFormat")
            StringFormat_PrintReceiptDateTime = POSMainProperty("ShortDateTime")
            StringFormat_PrintReceiptDate = POSMainProperty("ShortDate")
        Catch ex As Exception

        End Try


        If StringFormat_DateTime = "" Then
            StringFormat_DateTime = StringFormat_Date & " " & StringFormat_Time
        End If

        If StringFormat_PrintReceiptDateTime = "" Then
            StringFormat_PrintReceiptDateTime = "dd/MM/yyyy HH:mm"
        End If

        If StringFormat_PrintReceiptDate = "" Then
            StringFormat_PrintReceiptDate = "dd/MM/yyyy"
        End If


        StringFormat_PrintReceiptTime = "HH:mm"

        StringFormat_Percent = "##0.##"

        '---------------------------------Brand Variable ---------------------------
        If dtMainProperty.Columns.Contains("BrandID") Then
            POSBrandID = POSMainProperty("BrandID")
        Else
            POSBrandID = 0
        End If


        POSBrandName = ""
        ' BrandName stays empty when the column is absent or holds DBNull.
        If dtMainProperty.Columns.Contains("BrandName") Then
            If Not IsDBNull(POSMainProperty("BrandName")) Then
                POSBrandName = POSMainProperty("BrandName")
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Maps stored rounding codes to RoundType. Codes 1 to 3 round to whole units, 4 to 6 to
    ''' quarters, 7 to 9 to halves, and 10 to 13 to fives; 0 and any unknown code mean no rounding.
    ''' </summary>
    Public Shared Function SetRoundingTypeVariable(ByVal roundingType As Integer) As RoundType
        Select Case roundingType
            ' --------------------- ROUND to 1 unit ---------------------
            Case 0
                ' No Rounding decimal digit = 0
                Return RoundType.No_Rounding
            Case 1
                'Nearest 1 baht -> Roundind for 1 unit
                Return RoundType.Nearest_One_Baht
            Case 2
                'Large 1 baht -> Roundind for 1 unit
                Return RoundType.Large_One_Baht
            Case 3
                'Small 1 baht -> Rounding for 1 unit
                Return RoundType.Small_One_Baht

                ' --------------------- ROUND to 0.25 unit ---------------------
            Case 4
                '-0.25, 0.25 - > Rounding for this digit
                Return RoundType.Nearest_Quarter
            Case 5
                '0, 0.5 ,0.75, 1.25 -> Rounding for this digit 
                Return RoundType.Large_Quarter
            Case 6
                '0, 0.25 ,0.5, 1.25 -> Rounding for this digit 

                Return RoundType.Small_Quarter

                ' --------------------- ROUND to 0.5 unit ---------------------
            Case 7
                Return RoundType.Nearest_Half
            Case 8
                Return RoundType.Large_Half
            Case 9
                Return RoundType.Small_Half

                ' --------------------- ROUND to 5 ---------------------
            Case 10
                Return RoundType.To_five
            Case 11
                Return RoundType.Top_five

            Case 12
                Return RoundType.Bottom_five
            Case 13
                Return RoundType.To_five_one_Decimal
            Case Else
                Return RoundType.No_Rounding
        End Select
    End Function

    ''' <summary>
    ''' Returns POSStaffData when the ID matches it; otherwise loads the staff row into a new
    ''' detail. A missing or deactivated staff member yields an empty detail rather than Nothing.
    ''' </summary>
    Public Shared Function RetrieveStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer) As Data_StaffDetail
        Dim staffData As Data_StaffDetail
        Dim dtStaff As DataTable
        If staffID = POSStaffData.iStaffID Then
            Return POSStaffData
        Else
            staffData = New Data_StaffDetail
            dtStaff = FrontUtilMySQL.GetStaffDetail(dbUtil, conn, staffID)

            SetStaffDetailFromDataTable(dtStaff, staffData)

            Return staffData

        End If

    End Function


    ''' <summary>
    ''' Pay type 1120 always counts as charge to room. Otherwise the first row of PMS_PayTypeToPMS
    ''' with a matching PayTypeID decides, and a table without IsChargeToRoom, or no match, gives
    ''' False. The table must have been loaded by SetShopPropertyAndOperateTimeVAT.
    ''' </summary>
    Public Shared Function PMS_IsPaymentChargeToRoom(ByVal payTypeID As Integer) As Boolean

        If payTypeID = 1120 Then
            Return True
        End If

        If Not PMS_PayTypeToPMS.Columns.Contains("IsChargeToRoom") Then
            Return False
        End If

        For i As Integer = 0 To PMS_PayTypeToPMS.Rows.Count - 1
            If payTypeID = PMS_PayTypeToPMS.Rows(i)("PayTypeID") Then
                If PMS_PayTypeToPMS.Rows(i)("IsChargeToRoom") = 1 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Pay type 1130 returns 1. Otherwise the IsChargeToRoom value of the first matching row is
    ''' returned as stored, and 0 when no row matches.
    ''' </summary>
    Public Shared Function CMCPMS_IsPaymentChargeToRoom(ByVal payTypeID As Integer) As Integer

        If payTypeID = 1130 Then
            Return 1
        End If

        For i As Integer = 0 To CMCPMS_PayTypeToPMS.Rows.Count - 1
            If payTypeID = CMCPMS_PayTypeToPMS.Rows(i)("PayTypeID") Then
                Return CMCPMS_PayTypeToPMS.Rows(i)("IsChargeToRoom")
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Loads POSStaffData. The staff member's language is adopted only while POSLangID is still 0,
    ''' so a language already chosen is kept.
    ''' </summary>
    Public Shared Function SetStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer) As Boolean
        Dim dtStaff As DataTable

        dtStaff = FrontUtilMySQL.GetStaffDetail(dbUtil, conn, staffID)

        If POSLanguageFunction.POSLangID = 0 Then
            POSLanguageFunction.POSLangID = FrontUtilMySQL.GetLangIDFromStaff(dbUtil, conn, staffID)
        End If

        Return SetStaffDetailFromDataTable(dtStaff, POSStaffData)

    End Function

    ''' <summary>
    ''' Resets staffData before any check, so a False result leaves an empty detail in the caller's
    ''' variable. Returns False for no rows or for Activated equal to 0. The full name joins the
    ''' first and last names with two spaces.
    ''' </summary>
    Private Shared Function SetStaffDetailFromDataTable(ByVal dtStaff As DataTable, ByRef staffData As Data_StaffDetail) As Boolean
        staffData = New Data_StaffDetail
        If dtStaff.Rows.Count = 0 Then
            Return False
        End If

        If dtStaff.Rows(0)("Activated") = 0 Then
            Return False
        End If

        staffData.iStaffRoleID = dtStaff.Rows(0)("GroupID")
        staffData.iStaffID = dtStaff.Rows(0)("StaffID")
        staffData.szStaffCode = dtStaff.Rows(0)("StaffCode")
        staffData.szStaffFirstName = dtStaff.Rows(0)("FirstName")
        staffData.szStaffLastName = dtStaff.Rows(0)("LastName")

        staffData.szStaffFullName = staffData.szStaffFirstName & "  " & staffData.szStaffLastName
        Return True
    End Function

    ''' <summary>
    ''' Shop setup for the front program; same as the overload below.
    ''' </summary>
    Public Shared Function SetShopPropertyAndOperateTimeVAT(ByVal dbUtil As CDBUtil, _
                                                            ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                            ByVal shopID As Integer, _
                                                            ByVal computerID As Integer) As Boolean
        Return SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, computerID, ProgramFor.FrontProgram)
    End Function

    ''' <summary>
    ''' This loads the shop row, its sale modes, program properties, field lists and feature data,
    ''' after the main and computer properties. Returns False without changes if the shop is not
    ''' found.
    ''' </summary>
    Public Shared Function SetShopPropertyAndOperateTimeVAT(ByVal dbUtil As CDBUtil, _
                                                            ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                            ByVal shopID As Integer, _
                                                            ByVal computerID As Integer, ByVal setFromProgram As ProgramFor) As Boolean
        ' Order matters: the session date is set before HasRewardPointFeature uses POSCurrentDate,
        ' and the program variant overrides run before the default copies are taken. The main and
        ' computer rows must already be loaded, because they are copied at the end.
        Dim dtShop As DataTable
        dtShop = POSDBSQLFront.POSUtilSQL.GetShopProperty(dbUtil, conn, shopID)

        If dtShop.Rows.Count = 0 Then
            Return False
        End If

        POSShopID = shopID
        POSShopProperty = dtShop.Rows(0)
        ' VAT and service charge are copied from the shop row; SetAllPropertyBySaleMode can later
        ' replace ServiceCharge with a sale mode's rate.
        POSShopVAT = POSShopProperty("VAT")
        POSServiceCharge = POSShopProperty("ServiceCharge")
        POSShopOpenTime = POSShopProperty("OpenTime")
        POSShopCloseTime = POSShopProperty("CloseTime")
        POSInvID = FrontUtilMySQL.GetComputerStockToInvID(dbUtil, conn, shopID, computerID)
        Call SetCurrentSessionDate(dbUtil, conn, shopID)

        POSShopSaleModeProperty = POSDBSQLFront.POSUtilSQL.GetShopSaleModeProperty(dbUtil, conn, shopID)
        POSKDSSaleModeProperty = GetAndSetKDSSaleModePropertyDataTable(dbUtil, conn, shopID)
        POSProgramPropertyList = ProgramPropertyFunction.ListProgramPropertyData(dbUtil, conn)

        dtOrderTransactionField = FrontUtilMySQL.GetTransactionFieldData(dbUtil, conn, dtOrderDetailField, dtOrderProductSetLinkField, dtPayDetailField, dtPayByVoucherField, dtOtherIncomeField)
        dtProductField = FrontUtilMySQL.GetProductFieldData(dbUtil, conn, dtProductGroupField, dtProductDeptField)
        Call FrontUtilMySQL.GetHistoryFieldData(dbUtil, conn, dtHistoryOfChangeDetailField, dtHistoryOfMoveOrderDetailField, dtHistoryOfMoveTableField)

        PMS_PayTypeToPMS = FrontUtilMySQL.GetPayTypeSendToPMS(dbUtil, conn)
        CMCPMS_PayTypeToPMS = FrontUtilMySQL.ListCMCPMSPaymentChargeToRoom(dbUtil, conn, shopID)
        POSHotSpotWirelessProperty = FrontUtilMySQL.GetWirelessProperty(dbUtil, conn, shopID)
        dtPOSQuestionData = FrontUtilMySQL.ListQuestionUDDData(dbUtil, conn)
        dtPOSQuestionOption = FrontUtilMySQL.ListAllQuestionUDDOption(dbUtil, conn)
        POSDiscountHasSaleMode = FrontUtilMySQL.IsPromotionHasSaleModeField(dbUtil, conn)
        POSCancelReceiptWhenNewFullTax = FrontUtilMySQL.IsCancelReceiptWhenCreateNewFullTax(dbUtil, conn)
        POSHasSCDPromotion = FrontUtilMySQL.HasSCDExemptVATPromotion(dbUtil, conn, shopID)
        POSHasRewardPoint = FrontUtilMySQL.HasRewardPointFeature(dbUtil, conn, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(POSCurrentDate))
        POSPrepaidConfig = PrepaidConfig_Data.NewPrepaidConfig(FrontUtilMySQL.GetPrepaidConfig(dbUtil, conn))
        POSExchangeConfig = ExchangeCurrencyConfig_Data.NewExchangeConfig(FrontUtilMySQL.GetExchangeCurrencyConfig(dbUtil, conn))
        POSConvertNPromoToBonusProduct = SetConvertNPromotionToBonusProductData(dbUtil, conn, "", shopID)
        dtAllExchangeCurrency = POSDBSQLFront.POSUtilSQL.GetAllCurrency(dbUtil, conn)

        Call SetPropertyForFrontProductionProgram()
        If POSMainSystemCompany = MainSystemForCompany.MyKitchen Then
            Call SetPropertyForMyKitchen()
        End If

        ' Sale mode 1 restores these copies, so a sale mode that changes the live rows and list
        ' leaves them as loaded, overrides included. The next SetAllPropertyBySaleMode always applies.
        POSDefaultMainProperty = CopyDataRow(POSMainProperty)
        POSDefaultShopProperty = CopyDataRow(POSShopProperty)
        POSDefaultComputerProperty = CopyDataRow(POSComputerProperty)
        POSDefaultProgramPropertyList = New List(Of ProgramPropertyFunction.ProgramProperty_Data)(POSProgramPropertyList)
        currentSaleMode = 0

        Return True
    End Function

    ''' <summary>
    ''' Makes a detached copy: a new row of an empty clone of the source table's schema, holding the
    ''' same item values. Nothing in gives Nothing out.
    ''' </summary>
    Private Shared Function CopyDataRow(ByVal rData As DataRow) As DataRow
        If rData Is Nothing Then
            Return Nothing
        End If
        Dim rCopy As DataRow = rData.Table.Clone().NewRow()
        rCopy.ItemArray = rData.ItemArray
        Return rCopy
    End Function

    ''' <summary>
    ''' Runs only for the production program and edits live rows and flags in memory. A non-zero
    ''' PrintToKitchen becomes 2 on the computer row and every sale mode row; buffet, bill detail
    ''' printing and checker are switched off; several features are disabled; transactions close
    ''' after payment; and program property 46 is set to 0.
    ''' </summary>
    Private Shared Sub SetPropertyForFrontProductionProgram()

        If POSFrontProgramFor = ProgramFor.ProductionProgram Then
            'KDS
            '   In KDS : In Case Print To Kitchen Equal to 2 -> We don't need Product to send to printer when form order
            '   Set All PrintToKitchen To 2 On Memory

            If POSComputerProperty("PrintToKitchen") <> 0 Then
                POSComputerProperty("PrintToKitchen") = 2
            End If


            Dim i As Integer

            For i = 0 To POSShopSaleModeProperty.Rows.Count - 1
                If POSShopSaleModeProperty.Rows(i)("PrintToKitchen") <> 0 Then
                    POSShopSaleModeProperty.Rows(i)("PrintToKitchen") = 2
                End If
            Next

            'KDS
            'In KDS : No We Don't Allow Person Use Lock Edit Order After Print Bill Detail In KDS

            POSShopProperty("HasBuffetFeature") = 0
            POSShopProperty("LockEditOrderAfterPrintBillDetail") = 0
            POSShopProperty("PrintBillDetailBeforeCheckBill") = 0

            POSHasPrepaidCardFeature = False
            POSPTTProperty.HasLoyaltyFeature = False
            POSEVoucherSetting.HasEVoucherFeature = False
            POSConvertNPromoToBonusProduct.IsConvertData = False

            POSCRMFeature = False

            POSShopProperty("HasCheckerSystem") = 0
            POSMainProperty("AutoCloseTransactionAfterPaid") = 1

            ProgramPropertyFunction.SetProgramPropertyData(POSProgramPropertyList, 46, 0, "", Date.MinValue)

            POSAmountWhenAddOrderType = AddAmountOrderType.NormalAddOrder

        End If
    End Sub

    ''' <summary>
    ''' Sets the reference number flag to 1, program property 62 to 1, and
    ''' PrintReferenceBarCodeInReceipt to 3 on the live shop row.
    ''' </summary>
    Private Shared Sub SetPropertyForMyKitchen()

        POSCreateReferenceNoForTransaction = 1
        ProgramPropertyFunction.SetProgramPropertyData(POSProgramPropertyList, 62, 1, "", Date.MinValue)
        POSShopProperty("PrintReferenceBarCodeInReceipt") = 3

    End Sub

    ''' <summary>
    ''' Keeps a printer name that is valid. An invalid name optionally shows a message, and it is
    ''' then replaced, as an empty name is, by the system default printer, which is an empty string
    ''' when no default exists.
    ''' </summary>
    Private Shared Sub SetPOSReceiptPrinter(ByVal isDisplayErrorMessage As Boolean, ByRef receiptPrinter As ReceiptPrinterDetail_Data)

        Dim ps As New System.Drawing.Printing.PrintDocument

        If receiptPrinter.PrinterName <> "" Then
            ps.PrinterSettings.PrinterName = receiptPrinter.PrinterName
            If Not ps.PrinterSettings.IsValid Then
                If isDisplayErrorMessage Then
                    ' The message is built from five parts: two translated texts around the
                    ' printer name, separated by single spaces.
                    Dim msg(4) As String
                    msg(0) = POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 1, "ไม่พบเครื่องพิมพ์")
                    msg(1) = " "
                    msg(2) = receiptPrinter.PrinterName
                    msg(3) = " "
                    msg(4) = POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 2, "ที่จะใช้สำหรับพิมพ์ใบเสร็จ โปรแกรมจะทำการพิมพ์ผ่าน default printer แทน")

                    MessageBox.Show(String.Concat(msg), POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 3, "ไม่พบเครื่องพิมพ์"), MessageBoxButtons.OK)
                End If

                receiptPrinter.PrinterName = clsUtilData.PrintDocumentDefaultPrinter(ps.PrinterSettings)

            End If
        Else
            receiptPrinter.PrinterName = clsUtilData.PrintDocumentDefaultPrinter(ps.PrinterSettings)
        End If
    End Sub

    ''' <summary>
    ''' Performs the same check for the custom receipt printer, except that the message is always
    ''' shown.
    ''' </summary>
    Private Shared Sub SetPOSCustomReceiptPrinter()

        Dim ps As New System.Drawing.Printing.PrintDocument

        If POSCustomReceiptPrinter.PrinterName <> "" Then
            ps.PrinterSettings.PrinterName = POSCustomReceiptPrinter.PrinterName
            If Not ps.PrinterSettings.IsValid Then
                MessageBox.Show(POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 1, "ไม่พบเครื่องพิมพ์") & " " & POSCustomReceiptPrinter.PrinterName & POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 2, "ที่จะใช้สำหรับพิมพ์ใบเสร็จ โปรแกรมจะทำการพิมพ์ผ่าน default printer แทน"), POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 3, "ไม่พบเครื่องพิมพ์"), MessageBoxButtons.OK)

                POSCustomReceiptPrinter.PrinterName = clsUtilData.PrintDocumentDefaultPrinter(ps.PrinterSettings)

            End If
        Else
            POSCustomReceiptPrinter.PrinterName = clsUtilData.PrintDocumentDefaultPrinter(ps.PrinterSettings)
        End If

    End Sub


    ''' <summary>
    ''' The PrinterSettings passed in is changed: its PrinterName is set to the default printer's
    ''' name.
    ''' </summary>
    Public Shared Function PrintDocumentDefaultPrinter(ByVal ps As System.Drawing.Printing.PrinterSettings) As String
        Dim currentPrinter As String

        currentPrinter = ""

        ' A new PrinterSettings names the default printer, under .NET and Mono alike (Mono keeps a
        ' PrinterName of Nothing). If none is set as default, an empty name is returned.
        ps.PrinterName = New System.Drawing.Printing.PrinterSettings().PrinterName

        If ps.IsDefaultPrinter Then
            currentPrinter = ps.PrinterName
        End If

        Return currentPrinter

    End Function


    ''' <summary>
    ''' Reads the customer from the front table first and retries with fromFrontTable set to False
    ''' when that gives no row. No row at all returns an empty detail.
    ''' </summary>
    Public Shared Function SetCustomerDetailData(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal transactionID As Integer, ByVal computerID As Integer, ByVal fromFrontTable As Boolean) As Data_CustomerDetail
        Dim dtTransaction As DataTable
        dtTransaction = FrontUtilMySQL.GetTransactionCustomer(dbUtil, conn, transactionID, computerID, fromFrontTable)
        If dtTransaction.Rows.Count = 0 And fromFrontTable Then
            dtTransaction = FrontUtilMySQL.GetTransactionCustomer(dbUtil, conn, transactionID, computerID, False)
        End If


        If dtTransaction.Rows.Count = 0 Then
            Return New Data_CustomerDetail
        End If
        Return SetCustomerDetailData(dbUtil, conn, dtTransaction.Rows(0))

    End Function

    ''' <summary>
    ''' A session date of Date.MinValue from the database is replaced with today's date.
    ''' </summary>
    Public Shared Sub SetCurrentSessionDate(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer)

        POSCurrentDate = FrontUtilMySQL.GetCurrentSessionDate(dbUtil, conn, shopID)

        If POSCurrentDate = Date.MinValue Then
            POSCurrentDate = Now.Date
        End If
    End Sub

    ''' <summary>
    ''' Fills customer details from a transaction row. The name splits at the first space, so Aa Bb
    ''' Cc gives first name Aa and last name Bb Cc. When a member is attached, its code and group
    ''' are filled, and the member's names are used only if the transaction name was empty.
    ''' </summary>
    Public Shared Function SetCustomerDetailData(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal rTransactionDetail As DataRow) As Data_CustomerDetail
        Dim CustomerData As New Data_CustomerDetail
        Dim CustomerName As String
        Dim spacePosition As Integer
        Dim dtCustomerDetail As DataTable

        If Not IsDBNull(rTransactionDetail("TransactionName")) Then

            CustomerName = rTransactionDetail("TransactionName")
            CustomerData.szCustomerFullName = CustomerName
            If CustomerName <> "" Then
                spacePosition = InStr(CustomerName, " ")
                If spacePosition = 0 Then
                    CustomerData.szCustomerFirstName = CustomerName
                    CustomerData.szCustomerLastName = ""
                Else
                    CustomerData.szCustomerFirstName = Mid(CustomerName, 1, spacePosition - 1)
                    CustomerData.szCustomerLastName = Trim(Mid(CustomerName, spacePosition + 1))
                End If
            Else
                CustomerData.szCustomerFirstName = ""
                CustomerData.szCustomerLastName = ""
            End If


        End If

        ' A MemberDiscountID of 0 skips the member lookup. DBNull member fields are set to empty
        ' in the fetched table before they are read.
        If rTransactionDetail("MemberDiscountID") <> 0 Then

            dtCustomerDetail = FrontUtilMySQL.GetMemberCustomerDetail(dbUtil, conn, rTransactionDetail("MemberDiscountID"))

            If dtCustomerDetail.Rows.Count > 0 Then

                If IsDBNull(dtCustomerDetail.Rows(0)("MemberGroupName")) Then
                    dtCustomerDetail.Rows(0)("MemberGroupName") = ""
                End If

                If IsDBNull(dtCustomerDetail.Rows(0)("MemberFirstName")) Then
                    dtCustomerDetail.Rows(0)("MemberFirstName") = ""
                End If

                If IsDBNull(dtCustomerDetail.Rows(0)("MemberLastName")) Then
                    dtCustomerDetail.Rows(0)("MemberLastName") = ""
                End If

                CustomerData.iMemberID = dtCustomerDetail.Rows(0)("MemberID")
                CustomerData.szMemberCode = dtCustomerDetail.Rows(0)("MemberCode")
                CustomerData.iMemberGroupID = dtCustomerDetail.Rows(0)("MemberGroupID")
                CustomerData.szMemberGroupName = dtCustomerDetail.Rows(0)("MemberGroupName")

                If CustomerData.szCustomerFullName = "" Then
                    CustomerData.szCustomerFirstName = dtCustomerDetail.Rows(0)("MemberFirstName")
                    CustomerData.szCustomerLastName = dtCustomerDetail.Rows(0)("MemberLastName")
                    CustomerData.szCustomerFullName = CustomerData.szCustomerFirstName & " " & CustomerData.szCustomerLastName

                End If

            End If

        End If

        If Not IsDBNull(rTransactionDetail("QueueName")) Then
            CustomerData.szQueueName = rTransactionDetail("QueueName")
        Else
            CustomerData.szQueueName = ""
        End If


        Return CustomerData
    End Function

    ''' <summary>
    ''' Startup sequence for web service use: XML settings without error messages or printer setup,
    ''' then main, computer, shop and staff data. The main and computer properties must load before
    ''' the shop call, which copies those rows into the default snapshots. Return values are not
    ''' checked.
    ''' </summary>
    Public Shared Sub SetAllVariableForWebService(ByVal profileXMLFile As String, ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal computerID As Integer, ByVal staffID As Integer)
        InitailAllProgramFrontVariable(profileXMLFile, False, True, True, False, True)

        SetPOSMainProperty(dbUtil, conn)
        SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, computerID, staffID)
        SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, computerID)
        SetStaffDetail(dbUtil, conn, staffID)

    End Sub

    Public Shared Function ListSpecificPaymentDataTable(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal payTypeID As String) As DataTable
        Return FrontUtilMySQL.ListPaymentDetail(dbUtil, conn, payTypeID, POSLanguageFunction.POSLangID)
    End Function

    Public Shared Function GetPaymentDataTableFromPayTypeCode(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal payTypeCode As String) As DataTable
        Return FrontUtilMySQL.GetPaymentDetailByPayTypeCode(dbUtil, conn, payTypeCode, POSLanguageFunction.POSLangID)
    End Function

    ''' <summary>
    ''' Does nothing unless OPOS printing is active, and errors from the release are ignored.
    ''' </summary>
    Public Shared Sub ReleaseOPOSPrinter()

        If Not POSPrintReceiptFromOPOS Then
            Exit Sub
        End If

        Try
            Call POSOPOSPrintUtil.ReceiptPrintUtil.ReleaseOPOSPrinter(clsUtilData.OPOSReceiptPrinter)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Called at exit to free the OPOS printer, ignoring errors, and to log out of the linked
    ''' system when that feature is on.
    ''' </summary>
    Public Shared Sub ReleaseAllResourceWhenExitProgram()

        If POSPrintReceiptFromOPOS Then
            Try
                Call POSOPOSPrintUtil.ReceiptPrintUtil.ReleaseOPOSPrinter(clsUtilData.OPOSReceiptPrinter)
            Catch ex As Exception

            End Try
        End If
        If POSLink2OtherSystem IsNot Nothing AndAlso POSLink2OtherSystem.HasiNetLogaFeature Then
            POSLink2OtherSystem.iNetLoga_LogOutWhenExitProgram()
        End If

    End Sub

    Public Shared Function HasReturnProductInShop(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection) As Boolean
        Return FrontUtilMySQL.ShopHasReturnProduct(dbUtil, conn, POSShopID)
    End Function

    ''' <summary>
    ''' True only when program property 6 has the value 1.
    ''' </summary>
    Public Shared Function HasTelralixStockReport() As Boolean

        If ProgramPropertyFunction.GetProgramPropertyValue(POSProgramPropertyList, 6, 0) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Falls back to us-US when the language row is absent, when its culture column is DBNull, or
    ''' when reading it fails.
    ''' </summary>
    Public Shared Sub SetCurrentLangCultureString(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim dtLanguage As DataTable

        dtLanguage = FrontUtilMySQL.GetLanguageDetail(dbUtil, conn, POSLanguageFunction.POSLangID)

        If dtLanguage.Rows.Count = 0 Then
            CurrentCultureString = "us-US"
        Else
            Try
                If IsDBNull(dtLanguage.Rows(0)("LangCultureString")) Then
                    CurrentCultureString = "us-US"
                Else
                    CurrentCultureString = dtLanguage.Rows(0)("LangCultureString")
                End If

            Catch ex As Exception
                CurrentCultureString = "us-US"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Applies per-sale-mode overrides to the live rows and the program property list. Sale mode 1,
    ''' or any sale mode without a row in POSShopSaleModeProperty, takes every value from the
    ''' default copies. Repeating the current sale mode returns at once. Example: switching from 2
    ''' to 1 restores PrintToKitchen, PayTypeAvailable, ServiceCharge and the other settings from
    ''' the defaults.
    ''' </summary>
    Public Shared Sub SetAllPropertyBySaleMode(ByVal saleMode As Integer)
        Dim searchRowByIndex As Integer
        Dim i As Integer
        Dim TmpProgramPropertyValue As Integer
        Dim TmpProgramPropertyTextValue As String

        If currentSaleMode = saleMode Then
            Exit Sub
        End If

        searchRowByIndex = -1

        If saleMode <> 1 Then
            For i = 0 To POSShopSaleModeProperty.Rows.Count - 1
                If POSShopSaleModeProperty.Rows(i)("SaleMode") = saleMode Then
                    searchRowByIndex = i
                    Exit For
                End If
            Next
        End If

        '--------------- PrintToKitchen -------------

        If searchRowByIndex = -1 Then
            ' Each setting below follows one pattern: the default copy when no sale mode row
            ' applies, otherwise the sale mode row's column.
            POSComputerProperty("PrintToKitchen") = POSDefaultComputerProperty("PrintToKitchen")
        Else
            POSComputerProperty("PrintToKitchen") = POSShopSaleModeProperty.Rows(searchRowByIndex)("PrintToKitchen")
        End If

        '-------------- PayType Feature ------------------

        If searchRowByIndex = -1 Then
            POSComputerProperty("PayTypeAvailable") = POSDefaultComputerProperty("PayTypeAvailable")
        Else
            POSComputerProperty("PayTypeAvailable") = POSShopSaleModeProperty.Rows(searchRowByIndex)("PayTypeAvailable")
        End If

        '-------------- Service Charge ------------------

        If searchRowByIndex = -1 Then
            POSShopProperty("ServiceCharge") = POSDefaultShopProperty("ServiceCharge")
        Else
            POSShopProperty("ServiceCharge") = POSShopSaleModeProperty.Rows(searchRowByIndex)("ServiceCharge")
        End If
        ' POSServiceCharge mirrors the row value, so calculations see the rate of the active sale
        ' mode.
        POSServiceCharge = POSShopProperty("ServiceCharge")

        ' --------------------- Show BillDetail Before CHeckBill ------------

        If searchRowByIndex = -1 Then
            POSShopProperty("PrintBillDetailBeforeCheckBill") = POSDefaultShopProperty("PrintBillDetailBeforeCheckBill")
        Else
            POSShopProperty("PrintBillDetailBeforeCheckBill") = POSShopSaleModeProperty.Rows(searchRowByIndex)("PrintBillDetailBeforeCheckBill")
        End If

        ' --------------------------- Process After Submit Order ------------------

        If searchRowByIndex = -1 Then

            ' Program property 57 is refilled from the default list or from the sale mode's
            ' ProcessAfterSubmitOrder column; property 60 below does the same with
            ' ProcessAfterSaveOrder.
            TmpProgramPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(POSDefaultProgramPropertyList, 57, 0)
        Else
            TmpProgramPropertyValue = POSShopSaleModeProperty.Rows(searchRowByIndex)("ProcessAfterSubmitOrder")
        End If

        ProgramPropertyFunction.SetProgramPropertyData(POSProgramPropertyList, 57, TmpProgramPropertyValue, "", Date.MinValue)

        ' --------------------------- Process After Save Order ------------------
        If searchRowByIndex = -1 Then

            TmpProgramPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(POSDefaultProgramPropertyList, 60, 0)
        Else
            TmpProgramPropertyValue = POSShopSaleModeProperty.Rows(searchRowByIndex)("ProcessAfterSaveOrder")
        End If

        ProgramPropertyFunction.SetProgramPropertyData(POSProgramPropertyList, 60, TmpProgramPropertyValue, "", Date.MinValue)


        If searchRowByIndex = -1 Then
            TmpProgramPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(POSDefaultProgramPropertyList, 44, 0)
        Else
            TmpProgramPropertyValue = POSShopSaleModeProperty.Rows(searchRowByIndex)("PrintCheckSummaryWhenPrintJobOrder")
        End If
        ' Property 44 takes both a number and a text. A DBNull printer name in the sale mode row
        ' becomes an empty string.
        If searchRowByIndex = -1 Then
            TmpProgramPropertyTextValue = ProgramPropertyFunction.GetProgramPropertyTextValue(POSDefaultProgramPropertyList, 44, "")
        Else
            If Not IsDBNull(POSShopSaleModeProperty.Rows(searchRowByIndex)("PrinterNameForCheckSummaryWhenPrintJobOrder")) Then
                TmpProgramPropertyTextValue = POSShopSaleModeProperty.Rows(searchRowByIndex)("PrinterNameForCheckSummaryWhenPrintJobOrder")
            Else
                TmpProgramPropertyTextValue = ""
            End If
        End If
        ProgramPropertyFunction.SetProgramPropertyData(POSProgramPropertyList, 44, TmpProgramPropertyValue, TmpProgramPropertyTextValue, Date.MinValue)

        ' Property 131 comes from the sale mode row only when that column exists; otherwise the
        ' default is used even when a row was found.
        If searchRowByIndex = -1 Then
            TmpProgramPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(POSDefaultProgramPropertyList, 131, 0)
        ElseIf POSShopSaleModeProperty.Columns.Contains("AutoSubmitOrderAfterHoldTransaction") Then
            TmpProgramPropertyValue = POSShopSaleModeProperty.Rows(searchRowByIndex)("AutoSubmitOrderAfterHoldTransaction")
        Else
            TmpProgramPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(POSDefaultProgramPropertyList, 131, 0)
        End If
        ProgramPropertyFunction.SetProgramPropertyData(POSProgramPropertyList, 131, TmpProgramPropertyValue, "", Date.MinValue)

        If searchRowByIndex = -1 Then
            POSMainProperty("AutoCloseTransactionAfterPaid") = POSDefaultMainProperty("AutoCloseTransactionAfterPaid")
        Else
            POSMainProperty("AutoCloseTransactionAfterPaid") = POSShopSaleModeProperty.Rows(searchRowByIndex)("AutoCloseTransactionAfterPaid")
        End If
        ' Recorded last, so an exception midway leaves the old sale mode recorded and a retry
        ' applies the settings again.
        currentSaleMode = saleMode

    End Sub

#Region "Write Log Temp Version"
    ''' <summary>
    ''' Selects the file name prefix used by WriteDataToLogTextFile.
    ''' </summary>
    Public Enum DataLogFileType As Integer
        FrontModule = 0
        JobOrderLog = 1
        OtherLog = 2
    End Enum

    ''' <summary>
    ''' Writes to a file named by logFileName plus the date, with no prefix.
    ''' </summary>
    Public Shared Function WriteOtherDataToLogFile(ByVal logHeader As String, ByVal logDetail As String, ByVal logFileName As String) As Boolean
        Return WriteDataToLogTextFile(logHeader, logDetail, DataLogFileType.OtherLog, logFileName)
    End Function

    Public Shared Function WriteDataToLogFile(ByVal logHeader As String, ByVal logDetail As String) As Boolean
        Return WriteDataToLogTextFile(logHeader, logDetail, DataLogFileType.FrontModule, "")
    End Function

    Public Shared Function WriteJobOrderToLogFile(ByVal logHeader As String, ByVal logDetail As String) As Boolean
        Return WriteJobOrderToLogFile(logHeader, logDetail, "")
    End Function

    Public Shared Function WriteJobOrderToLogFile(ByVal logHeader As String, ByVal logDetail As String, ByVal extFileName As String) As Boolean
        Return WriteDataToLogTextFile(logHeader, logDetail, DataLogFileType.JobOrderLog, extFileName)
    End Function

    ''' <summary>
    ''' Appends to a dated text file in the Log folder under the application start folder. The
    ''' folder is not created here, so a missing folder makes the call return False, as does any
    ''' other error. The name is FrontModuleLog or JobOrderLog plus extFileName, an underscore, the
    ''' ddMMyyyy date in invariant culture, and .txt.
    ''' </summary>
    Private Shared Function WriteDataToLogTextFile(ByVal logHeader As String, ByVal logDetail As String, _
                                            ByVal DataLogType As DataLogFileType, ByVal extFileName As String) As Boolean

        Dim logFileName As String
        Dim logCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim logDate As String = Now.ToString("ddMMyyyy", logCulture)

        Select Case DataLogType
            Case DataLogFileType.JobOrderLog
                logFileName = "JobOrderLog" & extFileName & "_" & logDate & ".txt"

            Case DataLogFileType.OtherLog
                logFileName = extFileName & "_" & logDate & ".txt"

            Case Else
                logFileName = "FrontModuleLog" & extFileName & "_" & logDate & ".txt"

        End Select

        logFileName = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "Log" & _
                   System.IO.Path.DirectorySeparatorChar & logFileName

        Dim fsLog As System.IO.FileStream
        Dim swLog As System.IO.StreamWriter
        Try
            ' Append mode creates the file when absent and adds to its end otherwise.
            ' FileShare.Write lets other writers open the same file while it is open here.
            fsLog = New System.IO.FileStream(logFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Write)

            swLog = New System.IO.StreamWriter(fsLog)

            ' A blank header writes no timestamp line.
            If Trim(logHeader) <> "" Then
                swLog.WriteLine(Now.ToString("dd-MM-yyyy HH:mm:ss.fff", logCulture) & " : " & logHeader)
            End If

            ' A detail made only of spaces writes just the separator line, which is why some
            ' callers pass a single space. An empty detail writes nothing more, except a blank
            ' line when extFileName is set.
            If logDetail <> "" Then
                If Trim(logDetail) <> "" Then
                    swLog.WriteLine(logDetail)
                End If
                swLog.WriteLine("--------------------------------------------------------------------------------")
            Else
                If extFileName <> "" Then
                    swLog.WriteLine("")
                End If
            End If

            swLog.Close()
            fsLog.Close()

        Catch exLog As Exception
            Return False
        End Try

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Returns the logo for the sale mode, else the sale mode 1 logo, else an empty
    ''' HeaderLogo_Data.
    ''' </summary>
    Public Shared Function GetHeaderLogoDataFromArrayList(ByVal saleMode As Integer) As HeaderLogo_Data
        Dim HeaderLogoData As HeaderLogo_Data
        For i As Integer = 0 To POSHeaderLogoData.Length - 1
            HeaderLogoData = POSHeaderLogoData(i)
            If HeaderLogoData.SaleMode = saleMode Then
                Return HeaderLogoData
            End If
        Next
        For i As Integer = 0 To POSHeaderLogoData.Length - 1
            HeaderLogoData = POSHeaderLogoData(i)
            If HeaderLogoData.SaleMode = 1 Then
                Return HeaderLogoData
            End If
        Next
        Return New HeaderLogo_Data
    End Function


    ''' <summary>
    ''' With the feature on, refreshes deposit and cash totals for the current date, shop and
    ''' computer, limited to the current session when configured; session 0 means all sessions. Cash
    ''' sale is then net of deposits, so 2000 in cash with 500 deposited leaves 1500. With the
    ''' feature off, both totals become 0.
    ''' </summary>
    Public Shared Sub RefreshCurrentDepositCashAmount(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim filterSessionID As Integer
        Dim filterDateString As String


        If POSDepositCashSetting.HasDepositCashFeature Then
            If POSDepositCashSetting.CalculateOnlyInCurrentSession Then
                filterSessionID = POSCurrentSessionID
            Else
                filterSessionID = 0
            End If

            filterDateString = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(POSCurrentDate)

            POSDepositCashSetting.CurrentDepositAmount = FrontUtilMySQL.DepositCash_GetTotalDepositAmount(dbUtil, conn, filterDateString, POSShopID, filterSessionID, POSComputerID)

            POSDepositCashSetting.CurrentCashSaleAmount = FrontUtilMySQL.DepositCash_GetCurrentTotalCashAmount(dbUtil, conn, filterDateString, POSShopID, POSComputerID, filterSessionID)

            POSDepositCashSetting.CurrentCashSaleAmount -= POSDepositCashSetting.CurrentDepositAmount
        Else
            POSDepositCashSetting.CurrentCashSaleAmount = 0
            POSDepositCashSetting.CurrentDepositAmount = 0
        End If

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Public Shared Sub TestOPOSPrint(ByVal printText As String)
        ' Station 2 is the receipt station of the OPOS printer.
        If POSPrintReceiptFromOPOS Then
            Call OPOSReceiptPrinter.PrintNormal(2, printText)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the first #POS_NUM# with the computer's RegistrationNumber, with DBNull giving an
    ''' empty string, and the first #POS_SHOP# with ProductLevelName from the shop row. Later
    ''' occurrences stay as typed. Example: POS #POS_NUM# with R1 becomes POS R1.
    ''' </summary>
    Public Shared Function RetrieveReceiptHeaderOrFooterString(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                               ByVal strHeader As String, ByVal rComputer As DataRow) As String
        'Replace Data For #POS_NUM# With rComputer("RegistrationNumber")
        'Replace Data For #POS_SHOP# With POSShopProperty("ProductLevelName")
        Dim afterKeyPosition As Integer
        Dim replaceKey As String
        Dim FoundLocation As Integer

        replaceKey = "#POS_NUM#"
        FoundLocation = InStr(strHeader, replaceKey)
        If FoundLocation <> 0 Then
            afterKeyPosition = FoundLocation + Len(replaceKey)
            Dim strReplaceFor As String
            If IsDBNull(rComputer("RegistrationNumber")) Then
                strReplaceFor = ""
            Else
                strReplaceFor = rComputer("RegistrationNumber")
            End If
            strHeader = Mid(strHeader, 1, FoundLocation - 1) & strReplaceFor & Mid(strHeader, afterKeyPosition)
        End If

        replaceKey = "#POS_SHOP#"
        FoundLocation = InStr(strHeader, replaceKey)
        If FoundLocation <> 0 Then
            afterKeyPosition = FoundLocation + Len(replaceKey)

            Dim strReplaceFor As String
            strReplaceFor = POSShopProperty("ProductLevelName")
            strHeader = Mid(strHeader, 1, FoundLocation - 1) & strReplaceFor & Mid(strHeader, afterKeyPosition)
        End If

        Return strHeader
    End Function

    Public Enum CurrentLangIDFor As Integer
        ProductGroup = 0
        ProductDept = 1
        ProductName = 2
    End Enum

    Public Shared Function GetCurrentLangIDForProductGroupName() As Integer
        Return GetCurrentLangIDForDisplayProductName(CurrentLangIDFor.ProductGroup)
    End Function

    Public Shared Function GetCurrentLangIDForProductDeptName() As Integer
        Return GetCurrentLangIDForDisplayProductName(CurrentLangIDFor.ProductDept)
    End Function

    Public Shared Function GetCurrentLangIDForProductName() As Integer
        Return GetCurrentLangIDForDisplayProductName(CurrentLangIDFor.ProductName)
    End Function

    ''' <summary>
    ''' Returns the language ID whose name column should be shown, or 0 to keep the base name. It
    ''' returns 0 when switching is off, when POSLangID is 0 or 2, or when the field table for that
    ''' kind lacks a column such as ProductName3 for language 3.
    ''' </summary>
    Private Shared Function GetCurrentLangIDForDisplayProductName(ByVal langFor As CurrentLangIDFor) As Integer


        If Not POSSwitchProductNameInFront Then
            Return 0
        End If

        Select Case POSLanguageFunction.POSLangID
            Case 0, 2
                Return 0
            Case Else
                Dim strFieldName As String
                Dim dtRow() As DataRow
                Select Case langFor
                    Case CurrentLangIDFor.ProductGroup
                        strFieldName = "ProductGroupName" & POSLanguageFunction.POSLangID
                        dtRow = dtProductGroupField.Select("Field = '" & strFieldName & "'")

                    Case CurrentLangIDFor.ProductDept
                        strFieldName = "ProductDeptName" & POSLanguageFunction.POSLangID
                        dtRow = dtProductDeptField.Select("Field = '" & strFieldName & "'")

                    Case Else
                        strFieldName = "ProductName" & POSLanguageFunction.POSLangID
                        dtRow = dtProductField.Select("Field = '" & strFieldName & "'")

                End Select

                If dtRow.Length = 0 Then
                    Return 0
                Else
                    Return POSLanguageFunction.POSLangID
                End If
        End Select

    End Function



    ''' <summary>
    ''' Replaces the base name with the current language's name in each row of the given table where
    ''' that name is not empty; DBNull in either column becomes an empty string first. Example: a
    ''' row whose ProductName3 is empty keeps its ProductName.
    ''' </summary>
    Public Shared Sub SetProductNameBaseOnCurrentLanguageID(ByVal langFor As CurrentLangIDFor, ByRef dtProductData As DataTable)
        Dim langID As Integer
        Dim fieldLanguageName As String
        Dim fieldSelectedLanguage As String
        Dim i As Integer
        langID = GetCurrentLangIDForDisplayProductName(langFor)

        If langID = 0 Then
            Exit Sub
        End If

        Select Case langFor
            Case CurrentLangIDFor.ProductGroup
                fieldLanguageName = "ProductGroupName"
                fieldSelectedLanguage = "ProductGroupName" & langID

            Case CurrentLangIDFor.ProductDept
                fieldLanguageName = "ProductDeptName"
                fieldSelectedLanguage = "ProductDeptName" & langID

            Case Else
                fieldLanguageName = "ProductName"
                fieldSelectedLanguage = "ProductName" & langID

        End Select


        For i = 0 To dtProductData.Rows.Count - 1
            If IsDBNull(dtProductData.Rows(i)(fieldLanguageName)) Then
                dtProductData.Rows(i)(fieldLanguageName) = ""
            End If

            If IsDBNull(dtProductData.Rows(i)(fieldSelectedLanguage)) Then
                dtProductData.Rows(i)(fieldSelectedLanguage) = ""
            End If

            If dtProductData.Rows(i)(fieldSelectedLanguage) <> "" Then
                dtProductData.Rows(i)(fieldLanguageName) = dtProductData.Rows(i)(fieldSelectedLanguage)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Reads one group, department or product row and returns its name in the current language. It
    ''' returns defaultProductName when switching does not apply, when the row is missing, or when
    ''' the language name is empty.
    ''' </summary>
    Public Shared Function GetProductNameBaseOnCurrentLanguageID(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, _
                                                                 ByVal langFor As CurrentLangIDFor, _
                                                                 ByVal productID As Integer, _
                                                                 ByVal defaultProductName As String) As String
        Dim dt As DataTable
        Dim langID As Integer

        langID = GetCurrentLangIDForDisplayProductName(langFor)
        If langID = 0 Then
            Return defaultProductName
        End If

        Select Case langFor
            Case CurrentLangIDFor.ProductGroup
                dt = POSDBSQLFront.POSProductSQL.GetProductGroupDetail(dbUtil, conn, productID)

            Case CurrentLangIDFor.ProductDept
                dt = POSDBSQLFront.POSProductSQL.GetProductDeptDetail(dbUtil, conn, productID)

            Case Else
                dt = POSDBSQLFront.POSProductSQL.GetProductDetail(dbUtil, conn, productID)

        End Select

        If dt.Rows.Count = 0 Then
            Return defaultProductName
        End If

        Dim fieldLanguageName As String
        Dim fieldSelectedLanguage As String

        Select Case langFor
            Case CurrentLangIDFor.ProductGroup
                fieldLanguageName = "ProductGroupName"
                ' POSLangID is used directly here; it equals langID, because the check above
                ' returns a non-zero value only as that ID.
                fieldSelectedLanguage = "ProductGroupName" & POSLanguageFunction.POSLangID

            Case CurrentLangIDFor.ProductDept
                fieldLanguageName = "ProductDeptName"
                fieldSelectedLanguage = "ProductDeptName" & POSLanguageFunction.POSLangID

            Case Else
                fieldLanguageName = "ProductName"
                fieldSelectedLanguage = "ProductName" & POSLanguageFunction.POSLangID

        End Select

        If IsDBNull(dt.Rows(0)(fieldLanguageName)) Then
            dt.Rows(0)(fieldLanguageName) = ""
        End If

        If IsDBNull(dt.Rows(0)(fieldSelectedLanguage)) Then
            dt.Rows(0)(fieldSelectedLanguage) = ""
        End If

        If dt.Rows(0)(fieldSelectedLanguage) = "" Then
            Return defaultProductName
        Else
            Return dt.Rows(0)(fieldSelectedLanguage)
        End If

    End Function

    ''' <summary>
    ''' Same check as for product names, but for any given language ID and without the switch or the
    ''' language 2 rule; 0 stays 0.
    ''' </summary>
    Private Shared Function GetValidLangIDForProductName(ByVal langID As Integer) As Integer
        Select Case langID
            Case 0
                Return 0
            Case Else
                Dim strFieldName As String
                strFieldName = "ProductName" & langID
                Dim dtRow() As DataRow
                dtRow = dtProductField.Select("Field = '" & strFieldName & "'")
                If dtRow.Length = 0 Then
                    Return 0
                Else
                    Return langID
                End If
        End Select
    End Function


    ''' <summary>
    ''' Extracts the VAT contained in a VAT-inclusive amount. Example: 107 at 7 percent gives 107 ×
    ''' 7 / 107 = 7. For 100 at 7 percent the raw value is 6.542056…; with 4 digits it is truncated
    ''' to 6.5420, and with 2 it is formatted to 6.54. With 0 digits the format 0.## still keeps up
    ''' to two decimals.
    ''' </summary>
    Public Shared Function CalculateVATForRoundingDigit(ByVal VATAble As Decimal, _
                                                         ByVal vatPercent As Decimal) As Decimal

        Dim valueTemp As Decimal
        Dim i As Integer

        valueTemp = VATAble * vatPercent / (100 + vatPercent)

        If POSNoDecimalDigitForCalculateVAT = 4 Then
            Dim iPower As Decimal
            ' With 4 digits the power is 10000, and Decimal.Truncate drops any digits beyond four
            ' without rounding.
            iPower = CType(10 ^ POSNoDecimalDigitForCalculateVAT, Decimal)
            valueTemp = Decimal.Truncate(valueTemp * iPower) / iPower

        Else
            Dim VATFormat As String
            VATFormat = ""

            ' Builds one 0 per digit, so 3 digits gives the format 0.000.
            For i = 0 To POSNoDecimalDigitForCalculateVAT - 1
                VATFormat = VATFormat & "0"
            Next


            If VATFormat = "" Then
                VATFormat = "0.##"
            Else
                VATFormat = "0." & VATFormat
            End If

            ' Format returns a string, which is converted back to Decimal on assignment.
            valueTemp = Format(valueTemp, VATFormat)
        End If

        Return valueTemp

    End Function

    ''' <summary>
    ''' Appends a letter for split bills: split 1 gives A and 2 gives B, while 0 keeps the name.
    ''' Example: T5 with split 3 gives T5C.
    ''' </summary>
    Public Shared Function CreateSplitTableName(ByVal tableName As String, ByVal splitNo As Integer) As String
        Dim newTableName As String

        If splitNo <> 0 Then
            newTableName = tableName & Chr(65 + splitNo - 1)
        Else
            newTableName = tableName
        End If

        Return newTableName

    End Function

    ''' <summary>
    ''' Because the ratio is ByRef, a zero ratio held in the caller's variable is changed to 1 there
    ''' as well.
    ''' </summary>
    Public Shared Function ConvertCurrencyToMainCurrency(ByVal currencyPrice As Decimal, ByVal exchangeRate As Decimal, ByRef mainCurrencyRatio As Decimal) As Decimal


        If mainCurrencyRatio = 0 Then
            mainCurrencyRatio = 1
        End If

        ' The rate is per MainCurrencyRatio units of foreign currency. With rate 35 and ratio 1, a
        ' price of 10 becomes 350. With rate 25 and ratio 100, a price of 1000 becomes 1000 * 25
        ' / 100 = 250. Multiplying first keeps the quotient from being cut.
        Return currencyPrice * exchangeRate / mainCurrencyRatio
    End Function

    Public Shared Function ConvertMainCurrencyToOtherCurrency(ByVal mainCurrencyPrice As Decimal, ByVal exchangeRate As Decimal, ByRef mainCurrencyRatio As Decimal) As Decimal
        If exchangeRate = 0 Then
            exchangeRate = 1
        End If

        ' This is the inverse of ConvertCurrencyToMainCurrency. With rate 35 and ratio 1, a main
        ' price of 350 becomes 10. A rate of 0 is treated as 1 for this call only, because the
        ' parameter is ByVal. The ratio is not changed here. Multiplying first keeps it exact.
        Return mainCurrencyPrice * mainCurrencyRatio / exchangeRate
    End Function

    ''' <summary>
    ''' Rounds with the currency's own rounding type and decimal digits when the info table has
    ''' CurrencyRoundType. It then formats with the currency's CurrencyFormat, or with the main
    ''' price format when that is empty or absent. A DBNull format in the row is replaced by an
    ''' empty string in place.
    ''' </summary>
    Public Shared Function Currency_DisplayCurrencyPriceString(ByVal currencyPrice As Decimal, ByVal dtCurrencyInfo As DataTable, ByVal rCurrencry As DataRow) As String

        Dim currencyPriceAfterRounding As Decimal

        If Not dtCurrencyInfo.Columns.Contains("CurrencyRoundType") Then
            currencyPriceAfterRounding = currencyPrice
        Else
            Dim FinalProductRoundType As RoundType
            FinalProductRoundType = clsUtilData.SetRoundingTypeVariable(rCurrencry("CurrencyRoundType"))
            currencyPriceAfterRounding = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(currencyPrice, FinalProductRoundType, 0, rCurrencry("DigitForRoundingDecimal"))

        End If

        Dim displayFormat As String
        displayFormat = ""

        If dtCurrencyInfo.Columns.Contains("CurrencyFormat") Then
            If IsDBNull(rCurrencry("CurrencyFormat")) Then
                rCurrencry("CurrencyFormat") = ""
            End If
            displayFormat = rCurrencry("CurrencyFormat")
        End If

        If displayFormat = "" Then
            Return Format(currencyPriceAfterRounding, clsUtilData.StringFormat_Price)
        Else
            Return Format(currencyPriceAfterRounding, displayFormat)
        End If
    End Function

    ''' <summary>
    ''' Splits a cash change amount, given in the main currency, across the currencies set for cash
    ''' change on the paying currency: a main cash-change currency and optionally a sub currency
    ''' that takes the remainder below a threshold. Returns an empty list when there is no currency
    ''' data, no exchange rate for the shop and date, or no cash change setting.
    ''' </summary>
    Public Shared Function CreateCashChangeByCurrenyList(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal mainCurrencyTotalCashChange As Decimal, ByVal forPayCurrencyID As Integer) As List(Of Data_CashChangeByCurrency)

        Dim cashChangeCurrencyList As New List(Of Data_CashChangeByCurrency)

        If dtAllExchangeCurrency.Rows.Count = 0 Then
            Return cashChangeCurrencyList
        End If

        If Not dtAllExchangeCurrency.Columns.Contains("CashChange_MainCurrencyID") Then
            Return cashChangeCurrencyList
        End If

        Dim dtExchangeCurrencyDetail As DataTable

        '---------------------- Read ExchangeCurrency From DataBase-------------------------------
        dtExchangeCurrencyDetail = POSDBSQLFront.POSUtilSQL.GetExchangeCurrencyDetail(dbUtil, conn, POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(POSCurrentDate))

        If dtExchangeCurrencyDetail.Rows.Count = 0 Then
            Return cashChangeCurrencyList
        End If

        ' ------------ Find for Pay CurrencyID for this Pay Type --------------------------
        If forPayCurrencyID = 0 Then
            ' Zero means the paying currency is the main currency of the exchange rate rows.
            forPayCurrencyID = dtExchangeCurrencyDetail.Rows(0)("MainCurrencyID")
        End If

        Dim rForPayCurrency() As DataRow
        Dim rTempCurrency() As DataRow
        Dim rMainCurrency() As DataRow


        ' The paying currency must appear in dtAllExchangeCurrency, and a
        ' CashChange_MainCurrencyID of 0 on it means no split is made.
        rForPayCurrency = dtAllExchangeCurrency.Select("CurrencyID = " & forPayCurrencyID)
        If rForPayCurrency.Length = 0 Then
            Return cashChangeCurrencyList
        End If

        ' forPayCurrencyID is Currency ID for this PayType
        '----------------------- Not Setting for Cash Change for this Currency ------------------
        If rForPayCurrency(0)("CashChange_MainCurrencyID") = 0 Then
            Return cashChangeCurrencyList
        End If

        ' ------------- CashChangeCurrencyID -------------------------------------
        Dim mainCashChangeCurrencyCashChangeAmount As Decimal
        ' Get main Currency For this PayType

        '----------------- CashChange MainCashChange is Main Currency ---------------------
        If rForPayCurrency(0)("CashChange_MainCurrencyID") = dtExchangeCurrencyDetail.Rows(0)("MainCurrencyID") Then
            ' When change is paid in the main currency, no conversion is needed. Otherwise the
            ' amount is converted with that currency's rate, so 350 main at rate 35 and ratio 1
            ' gives 10.
            mainCashChangeCurrencyCashChangeAmount = mainCurrencyTotalCashChange
            rTempCurrency = dtAllExchangeCurrency.Select("CurrencyID = " & rForPayCurrency(0)("CashChange_MainCurrencyID"))
        Else
            rTempCurrency = dtExchangeCurrencyDetail.Select("CurrencyID = " & rForPayCurrency(0)("CashChange_MainCurrencyID"))
            If rTempCurrency.Length = 0 Then
                Return cashChangeCurrencyList
            End If
            mainCashChangeCurrencyCashChangeAmount = ConvertMainCurrencyToOtherCurrency(mainCurrencyTotalCashChange, rTempCurrency(0)("ExchangeRate"), rTempCurrency(0)("MainCurrencyRatio"))
        End If

        '------------------- No Sub Currency for Cash Change ------------------------
        If rForPayCurrency(0)("CashChange_SubCurrencyID") = 0 Then
            ' Without a sub currency, the whole amount goes to the cash-change currency as a
            ' single entry.
            If IsDBNull(rTempCurrency(0)("CurrencyShortName")) Then
                rTempCurrency(0)("CurrencyShortName") = ""
            End If
            cashChangeCurrencyList.Add(Data_CashChangeByCurrency.NewCashChangeByCurrency(rForPayCurrency(0)("CashChange_MainCurrencyID"), rTempCurrency(0)("CurrencyShortName"), mainCashChangeCurrencyCashChangeAmount))
            Return cashChangeCurrencyList
        End If

        '----------------------- Has CashChange in Sub Currency -----------------------------
        Dim subCurrencyForAmountLessThan As Decimal
        Dim subCurrencyCashChangeAmount As Decimal
        Dim subCashChangeCurrencyCashChangeAmount As Decimal

        ' The sub currency takes the amount Mod the threshold. Example: 350 with a threshold of
        ' 100 leaves 50 for the sub currency and 300 for the main cash-change currency, and a
        ' threshold of 0 sends everything to the main one.
        subCurrencyForAmountLessThan = rForPayCurrency(0)("CashChange_SubCurrencyForAmountLessThan")

        If subCurrencyForAmountLessThan <> 0 Then
            subCurrencyCashChangeAmount = _
                    mainCashChangeCurrencyCashChangeAmount Mod subCurrencyForAmountLessThan
        Else
            subCurrencyCashChangeAmount = 0
        End If

        '-------------------- Find SubCurrency and convert the remainder to it ----------------------
        If subCurrencyCashChangeAmount <> 0 Then


            rMainCurrency = dtExchangeCurrencyDetail.Select("CurrencyID = " & rForPayCurrency(0)("CashChange_SubCurrencyID"))

            If rMainCurrency.Length = 0 Then
                ' No rate for the sub currency: the remainder stays in the cash-change currency.
                subCashChangeCurrencyCashChangeAmount = 0
                subCurrencyCashChangeAmount = 0
            Else
                ' The remainder is in the cash-change currency, so it is first turned back into
                ' the main currency when the two differ, and then into the sub currency. Example:
                ' a remainder of 50 main at sub rate 25 and ratio 1 gives 2.
                subCashChangeCurrencyCashChangeAmount = subCurrencyCashChangeAmount
                If rForPayCurrency(0)("CashChange_MainCurrencyID") <> dtExchangeCurrencyDetail.Rows(0)("MainCurrencyID") And rTempCurrency.Length > 0 Then
                    subCashChangeCurrencyCashChangeAmount = ConvertCurrencyToMainCurrency(subCashChangeCurrencyCashChangeAmount, rTempCurrency(0)("ExchangeRate"), rTempCurrency(0)("MainCurrencyRatio"))
                End If
                subCashChangeCurrencyCashChangeAmount = ConvertMainCurrencyToOtherCurrency(subCashChangeCurrencyCashChangeAmount, rMainCurrency(0)("ExchangeRate"), rMainCurrency(0)("MainCurrencyRatio"))
            End If

        Else
            ' An empty array marks that no sub currency row is used; the sub amount stays 0, so
            ' the array is never indexed.
            rMainCurrency = New DataRow() {}
        End If

        '------------------ Recalculate Cash Change again ------------------
        mainCashChangeCurrencyCashChangeAmount = mainCashChangeCurrencyCashChangeAmount - subCurrencyCashChangeAmount

        ' Entries with a zero amount are left out, so the list can hold two entries, one entry or
        ' none.
        If mainCashChangeCurrencyCashChangeAmount <> 0 Then

            If IsDBNull(rTempCurrency(0)("CurrencyShortName")) Then
                rTempCurrency(0)("CurrencyShortName") = ""
            End If

            cashChangeCurrencyList.Add(Data_CashChangeByCurrency.NewCashChangeByCurrency(rForPayCurrency(0)("CashChange_MainCurrencyID"), rTempCurrency(0)("CurrencyShortName"), mainCashChangeCurrencyCashChangeAmount))
        End If


        If subCashChangeCurrencyCashChangeAmount <> 0 Then

            If IsDBNull(rMainCurrency(0)("CurrencyShortName")) Then
                rMainCurrency(0)("CurrencyShortName") = ""
            End If

            cashChangeCurrencyList.Add(Data_CashChangeByCurrency.NewCashChangeByCurrency(rForPayCurrency(0)("CashChange_SubCurrencyID"), rMainCurrency(0)("CurrencyShortName"), subCashChangeCurrencyCashChangeAmount))

        End If


        Return cashChangeCurrencyList

    End Function

    Public Shared Sub FormatTextBoxForInsertAmount(ByVal txtAmount As TextBox)
        Call FormatTextBoxForInsertAmount(txtAmount, StringFormat_Price)

    End Sub

    ''' <summary>
    ''' Reformats a typed amount with thousands separators but keeps the text after the decimal
    ''' point as typed, so typing can continue, and moves the caret to the end. Non-numeric text is
    ''' left alone. Example with #,##0.00: 1234.5 becomes 1,234.5 and .75 becomes 0.75. A format
    ''' without a point formats the whole value with it.
    ''' </summary>
    Public Shared Sub FormatTextBoxForInsertAmount(ByVal txtAmount As TextBox, ByVal stringPriceFormat As String)
        If Not IsNumeric(txtAmount.Text) Then
            Exit Sub
        End If

        If stringPriceFormat = "" Then
            stringPriceFormat = clsUtilData.StringFormat_Price
        End If

        Dim FoundDot As Integer
        Dim strPrice As String
        Dim strPriceToDot As String
        Dim strAfterDot As String

        If InStr(stringPriceFormat, ".") <> 0 Then

            FoundDot = InStr(txtAmount.Text, ".")
            If FoundDot = 0 Then
                strPriceToDot = txtAmount.Text
                strAfterDot = ""
            Else
                strPriceToDot = Mid(txtAmount.Text, 1, FoundDot - 1)
                strAfterDot = Mid(txtAmount.Text, FoundDot)
                ' Nothing before the point, as in ".75" or "-.5", counts as 0.
                If strPriceToDot = "" Or strPriceToDot = "-" Then
                    strPriceToDot = strPriceToDot & "0"
                End If
            End If

            strPrice = Format(CDec(strPriceToDot), "#,##0") & strAfterDot

        Else
            strPrice = Format(CDec(txtAmount.Text), stringPriceFormat)
        End If

        txtAmount.Text = strPrice
        txtAmount.SelectionStart = Len(txtAmount.Text)

    End Sub

    ''' <summary>
    ''' Opens the drawer according to its port type: the USB printer port by port number (100 to 102
    ''' from the type code), digital output, a serial port numbered 1 to 10, or, for port 99, a
    ''' command sent through the receipt printer or the OPOS drawer. Other port numbers do nothing.
    ''' </summary>
    Public Shared Sub OpenCashDrawer()

        Select Case POSPortProperty.DrawerPortType
            Case CommPortType.USBPrinterPort
                FrontHardwareLib.HardwareOPOS.SendCmdOpenCashDrawer(POSPortProperty.DrawerPort)
            Case CommPortType.DigitalOutput
                FrontHardwareLib.HardwareOPOS.OpenGPOS_CashDrawer()

            Case Else
                If POSPortProperty.DrawerPort > 0 And POSPortProperty.DrawerPort <= 10 Then
                    POSSerialPort.POSSerialDrawer.OpenSerialPortDrawer(POSPortProperty)

                ElseIf POSPortProperty.DrawerPort = 99 Then

                    If Not POSPrintReceiptFromOPOS Then

                        RawPrinterHelper.OpenDKPortDrawer(POSReceiptPrinter.PrinterName, POSPortProperty.DrawerCommandFromPrinter)

                    Else
                        POSOPOSPrintUtil.ReceiptPrintUtil.OpenCashDrawer(clsUtilData.OPOSDrawerName)
                    End If

                End If
        End Select

    End Sub

    ''' <summary>
    ''' When program property 1091 has the value 1, the job goes to the print manager server at the
    ''' address held in that property's text value, and failures are logged. Otherwise it goes to
    ''' the front print manager.
    ''' </summary>
    Public Shared Sub SendMessageToPrintManager(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer, ByVal fromStaffID As Integer, ByVal tableID As Integer, ByVal noteForPrint As String)

        Dim IPAddressSystemPrintManagerServer As Integer
        Dim iPAddressPrintManagerServer As String
        Dim errorMessage As String

        IPAddressSystemPrintManagerServer = ProgramPropertyFunction.GetProgramPropertyValue(POSProgramPropertyList, 1091, 0)
        If IPAddressSystemPrintManagerServer = 1 Then
            iPAddressPrintManagerServer = ProgramPropertyFunction.GetProgramPropertyTextValue(POSProgramPropertyList, 1091, "")
            errorMessage = ""
            clsUtilData.WriteJobOrderToLogFile("FrontUtil : SendMessageToPrintManagerServer : IPAddress : " & iPAddressPrintManagerServer, "", "")
            If Not FrontCenterObjectLib.FrontObjLib.SendMessageToPrintManagerServerFromPrintDataFromDB(iPAddressPrintManagerServer, transID, transComID, fromComputerID, fromStaffID, tableID, errorMessage) Then
                errorMessage = "FrontUtil.SendMessageToPrintManager To PrintManagerServer Error : " & errorMessage
                clsUtilData.WriteJobOrderToLogFile(errorMessage, " ", "")
            End If
        Else
            clsUtilData.WriteJobOrderToLogFile("FrontUtil : SendMessageToFrontPrintManager", "", "")
            FrontCenterObjectLib.FrontObjLib.SendMessageToFrontPrintManager(transID, transComID, fromComputerID)
        End If
    End Sub

    ''' <summary>
    ''' Prepare Text In Change Date Combobox
    ''' </summary>
    ''' <param name="cboChangeDate">Combobox</param>
    ''' <remarks></remarks>
    Public Shared Sub SetTextInChangeDateComboBox(ByVal cboChangeDate As ComboBox)
        ' On first use, adds the three entries. Later calls only rewrite their texts, for example
        ' after a language change, so a non-empty combo box must already hold at least three
        ' items.
        If cboChangeDate.Items.Count = 0 Then
            cboChangeDate.Items.Add("-")
            cboChangeDate.Items.Add(POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 4, "เปลี่ยนวันที่"))
            cboChangeDate.Items.Add(POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 5, "ไม่กำหนดวัน"))
        Else
            cboChangeDate.Items(0) = "-"
            cboChangeDate.Items(1) = POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 4, "เปลี่ยนวันที่")
            cboChangeDate.Items(2) = POSLanguageFunction.GetLanguageText(POSLanguageFunction.LANG_FRONTUTIL, 5, "ไม่กำหนดวัน")
        End If
    End Sub


    ''' <summary>
    ''' Returns an empty setting when the temporary table is absent. Otherwise it collects the
    ''' PriceGroupID of each row returned for the shop and turns conversion on when there is at
    ''' least one row.
    ''' </summary>
    Private Shared Function SetConvertNPromotionToBonusProductData(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal propertyTextValue As String, ByVal shopID As Integer) As ConvertNPromotionToBonusProduct_Data
        Dim ConvertNPromotionToBonusProduct As New ConvertNPromotionToBonusProduct_Data
        Dim i As Integer
        Dim dtData As DataTable

        If Not POSDBSQLFront.POSUtilSQL.IsTableExist(dbUtil, conn, "OrderCalculateNPromotionToBonusProductTemp") Then
            Return ConvertNPromotionToBonusProduct
        End If

        dtData = FrontUtilMySQL.GetNPromotionForConvertToBonusProduct(dbUtil, conn, shopID)

        If dtData.Rows.Count > 0 Then
            ConvertNPromotionToBonusProduct.IsConvertData = True

            For i = 0 To dtData.Rows.Count - 1
                ReDim Preserve ConvertNPromotionToBonusProduct.ConvertNPromotionID(ConvertNPromotionToBonusProduct.ConvertNPromotionID.Length)
                ConvertNPromotionToBonusProduct.ConvertNPromotionID(ConvertNPromotionToBonusProduct.ConvertNPromotionID.Length - 1) = dtData.Rows(i)("PriceGroupID")
            Next
        Else
            ConvertNPromotionToBonusProduct.IsConvertData = False
        End If

        Return ConvertNPromotionToBonusProduct

    End Function

    '--------------------- Load Order Transaction Field and Detail Field ---

    Private Shared Function GetAndSetKDSSaleModePropertyDataTable(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer) As DataTable

        ' Adds InsertKDSWhenAddOrder with 0 in every row when the query result lacks it, so
        ' callers can read the column without checking.
        Dim dt As DataTable
        Dim i As Integer

        dt = POSDBSQLFront.POSUtilSQL.GetKDSSaleModeProperty(dbUtil, conn, shopID)

        If Not dt.Columns.Contains("InsertKDSWhenAddOrder") Then
            dt.Columns.Add("InsertKDSWhenAddOrder", System.Type.GetType("System.Int32"))

            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i)("InsertKDSWhenAddOrder") = 0
            Next

        End If

        Return dt

    End Function

    ''' <summary>
    ''' Checks whether spreading discountPrice over the rows in proportion to each row's price,
    ''' rounded to whole units, would overshoot. Each row but the last gets its rounded share, and
    ''' the last gets what is left. Returns True when the remainder goes negative or reaches 0
    ''' before the last row. Example: 10 over 50, 30, 20 of 100 gives 5, 3, 2 and False; 1 over 80,
    ''' 20 gives 1 at the first row, leaving 0, so True.
    ''' </summary>
    Public Shared Function IsWeightDiscountWithDecimalDigit(ByVal dtCalDiscount As DataTable, ByVal discountPrice As Decimal, ByVal totalPriceBeforeDiscount As Decimal, ByVal columnNameForCalculatePrice As String) As Boolean

        Dim i As Integer
        Dim iPrice As Decimal
        Dim tempPrice As Decimal

        Dim hasVariance As Boolean = False

        tempPrice = discountPrice

        For i = 0 To dtCalDiscount.Rows.Count - 1

            If i = dtCalDiscount.Rows.Count - 1 Then
                iPrice = tempPrice
                tempPrice = 0
            Else
                iPrice = Format(discountPrice * (dtCalDiscount.Rows(i)(columnNameForCalculatePrice)) / totalPriceBeforeDiscount, "0")
                tempPrice = tempPrice - iPrice
            End If

            If tempPrice < 0 Then
                hasVariance = True
                Exit For
            End If

            If i < dtCalDiscount.Rows.Count - 1 And tempPrice <= 0 Then

                hasVariance = True
                Exit For

            End If
        Next

        Return hasVariance
    End Function

    ''' <summary>
    ''' Builds the table text for a receipt in restaurant mode, or whenever the transaction has a
    ''' table. Status 15 looks up the tables of the transaction it was split from and appends # and
    ''' the split number.
    ''' </summary>
    Public Shared Function GetTableNoForPrintReceipt(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal transDetail As Data_TransactionDetail) As String
        Dim dtTable As DataTable
        Dim strTableNo As String
        Dim hasSpecialTableNoResult As Boolean
        Dim i As Integer
        Dim tempTransID, tempComputerID As Integer

        If POSCurrentInterface = ShopType.RestaurantInterface Or transDetail.TableID <> 0 Then
            If transDetail.TransactionStatus = 15 Then
                tempTransID = transDetail.SplitFromTransactionID
                tempComputerID = transDetail.SplitFromComputerID
            Else
                tempTransID = transDetail.TransactionID
                tempComputerID = transDetail.ComputerID
            End If

            dtTable = POSDBSQLFront.POSManageTransaction.GetAllTableNameOfTransaction(dbUtil, conn, tempTransID, tempComputerID)

            strTableNo = ""

            Dim hasSpecialResult As Integer
            hasSpecialResult = ProgramPropertyFunction.GetProgramPropertyValue(POSProgramPropertyList, 1039, 0)
            If hasSpecialResult = 1 Then
                hasSpecialTableNoResult = True
            Else
                hasSpecialTableNoResult = False
            End If

            ' With program property 1039 set to 1, several tables show as first-last, such as
            ' T1-T5. Otherwise two or three tables are listed with commas, and four or more show
            ' only the transaction's own table, or the first one when it is not among them.
            If hasSpecialTableNoResult Then

                If dtTable.Rows.Count = 0 Then
                    strTableNo = ""
                ElseIf dtTable.Rows.Count = 1 Then
                    strTableNo = dtTable.Rows(0)("TableName")
                Else
                    strTableNo = dtTable.Rows(0)("TableName") & "-" & dtTable.Rows(dtTable.Rows.Count - 1)("TableName")
                End If

            Else

                Select Case dtTable.Rows.Count
                    Case 1
                        strTableNo = dtTable.Rows(0)("TableName")

                    Case 2, 3
                        For i = 0 To dtTable.Rows.Count - 1
                            strTableNo = strTableNo & dtTable.Rows(i)("TableName") & ", "
                        Next

                        If strTableNo <> "" Then
                            strTableNo = Mid(strTableNo, 1, Len(strTableNo) - 2)
                        End If
                    Case Is >= 4
                        For i = 0 To dtTable.Rows.Count - 1
                            If dtTable.Rows(i)("TableID") = transDetail.TableID Then
                                strTableNo = dtTable.Rows(i)("TableName")
                                Exit For
                            End If
                        Next
                        If strTableNo = "" Then
                            strTableNo = dtTable.Rows(0)("TableName")
                        End If
                End Select
            End If

            ' When no name is found, the name stored on the transaction is tried first in the
            ' front table, then outside it, and finally by TableID, with each miss logged.
            If strTableNo = "" Then
                'Replace TableID Not Found In Order Transaction (From Temp Table)
                strTableNo = POSDBSQLFront.POSManageTransaction.GetTtransactionTableName(dbUtil, conn, tempTransID, tempComputerID, True)

                If strTableNo = "" Then
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(dbUtil, conn, "Can not Get Table No In Front Table When Print Receipt No. For TransactionID = " & transDetail.TransactionID & " And ComputerID = " & transDetail.ComputerID)
                    strTableNo = POSDBSQLFront.POSManageTransaction.GetTtransactionTableName(dbUtil, conn, tempTransID, tempComputerID, False)
                End If

                If strTableNo = "" Then
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(dbUtil, conn, "Can not Get Table No In Front Table When Print Receipt No. For TransactionID = " & transDetail.TransactionID & " And ComputerID = " & transDetail.ComputerID & ", Using TableID From TransDetail = " & transDetail.TableID)
                    strTableNo = POSDBSQLFront.POSManageTransaction.GetTableName(dbUtil, conn, transDetail.TableID)
                End If

            End If


            If transDetail.TransactionStatus = 15 Then
                strTableNo = strTableNo & " # " & transDetail.SplitNo
            End If

        Else

            strTableNo = ""

        End If

        Return strTableNo

    End Function

    ''' <summary>
    ''' Looks for Resources/Payment/Payment_ followed by the pay type ID, zero-padded below 10, and
    ''' .png, so 7 gives Payment_07.png and 12 gives Payment_12.png. A missing or unreadable file
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function GetPaymentImage(ByVal payTypeID As Integer) As System.Drawing.Bitmap
        Dim fileName As String
        fileName = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "Resources" & System.IO.Path.DirectorySeparatorChar & "Payment" & System.IO.Path.DirectorySeparatorChar & "Payment_"

        If payTypeID < 10 Then
            fileName = fileName & "0"
        End If

        fileName = fileName & payTypeID & ".png"
        If Not System.IO.File.Exists(fileName) Then
            Return Nothing
        End If

        Try
            Return New System.Drawing.Bitmap(fileName)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
