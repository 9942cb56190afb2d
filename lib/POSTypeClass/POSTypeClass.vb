Namespace POSTypeClass

    ''' <summary>
    ''' The company whose main system the front program works with. 0 is no particular company.
    ''' </summary>
    Public Enum MainSystemForCompany As Integer
        MyKitchen = 1
    End Enum

    ''' <summary>
    ''' There is no zero member, so a ShopType variable left at its default holds 0, which matches
    ''' no named value.
    ''' </summary>
    Public Enum ShopType As Integer
        RestaurantInterface = 1
    End Enum

    ''' <summary>
    ''' Also has no zero member. An unset value is 0 and matches none of the three functions.
    ''' </summary>
    Public Enum ProgramFunction As Integer
        POSFunction = 1
        KeyInFunction = 2
        KDSFunction = 3
    End Enum

    ''' <summary>
    ''' Values run from 1 to 5, so a default 0 is not a discount type.
    ''' </summary>
    Public Enum DiscountType As Integer
        Voucher = 1
        Member_Staff = 2
        Employe = 3
        Coupon = 4
        Other = 5
    End Enum

    ''' <summary>
    ''' Here 0 is a named member, so an unset value means no VAT on a free bill.
    ''' </summary>
    Public Enum CalculateVATWhenFreeBill As Integer
        HaveNoVATFreeBill = 0
        HaveVATFreeBill = 1
        Ask = 2
    End Enum

    ''' <summary>
    ''' The rounding types, in the order of the stored values 0 to 13.
    ''' </summary>
    Public Enum RoundType As Integer
        No_Rounding = 0
        ''' <summary>
        ''' Members after No_Rounding number themselves upward by one. For example, Large_Quarter is
        ''' 5 and Small_Half is 9.
        ''' </summary>
        Nearest_One_Baht
        Large_One_Baht
        Small_One_Baht
        Nearest_Quarter
        Large_Quarter
        Small_Quarter
        Nearest_Half
        Large_Half
        Small_Half
        To_five
        Top_five
        Bottom_five
        ''' <summary>
        ''' This is value 13, the last. A stored number above 13 casts to an unnamed RoundType.
        ''' </summary>
        To_five_one_Decimal
    End Enum

    ''' <summary>
    ''' These enums have only None = 0, so a default or zero value is None. Casting any other stored
    ''' number gives an unnamed value.
    ''' </summary>
    Public Enum CloneTransactionType As Integer
        None = 0
    End Enum

    Public Enum ServiceChargeType As Integer
        None = 0
    End Enum

    Public Enum OutOfStockProduct As Integer
        None = 0
    End Enum

    Public Enum PrintShortReceiptType As Integer
        None = 0
    End Enum

    Public Enum RewardPoint3rdParty As Integer
        None = 0
    End Enum

    Public Enum MembershipFeatureType As Integer
        None = 0
    End Enum

    ''' <summary>
    ''' As a Structure it is copied whole on assignment, so changing a copy leaves the original
    ''' unchanged. Its string fields start as Nothing, not "".
    ''' </summary>
    Public Structure Data_StaffDetail
        Public iStaffID As Integer
        Public iStaffRoleID As Integer
        Public szStaffCode As String
        Public szStaffFirstName As String
        Public szStaffLastName As String
        Public szStaffFullName As String
    End Structure

    ''' <summary>
    ''' The strings start as "", so reading a field before it is filled gives "", not Nothing. The
    ''' IDs start at 0.
    ''' </summary>
    Public Class Data_CustomerDetail
        Public szCustomerFullName As String = ""
        Public szCustomerFirstName As String = ""
        Public szCustomerLastName As String = ""
        Public iMemberID As Integer
        Public szMemberCode As String = ""
        Public iMemberGroupID As Integer
        Public szMemberGroupName As String = ""
        Public szQueueName As String = ""
    End Class

    ''' <summary>
    ''' Every field starts at 0 until set.
    ''' </summary>
    Public Class Data_TransactionDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public TableID As Integer
        Public TransactionStatus As Integer
        Public SplitFromTransactionID As Integer
        Public SplitFromComputerID As Integer
        Public SplitNo As Integer
    End Class

    Public Class Data_CashChangeByCurrency
        Public CurrencyID As Integer
        Public CurrencyShortName As String
        Public CashChangeAmount As Decimal

        ''' <summary>
        ''' Fills all three fields in one call.
        ''' </summary>
        Public Shared Function NewCashChangeByCurrency(ByVal currencyID As Integer, ByVal currencyShortName As String, ByVal cashChangeAmount As Decimal) As Data_CashChangeByCurrency
            Return New Data_CashChangeByCurrency With {.CurrencyID = currencyID, .CurrencyShortName = currencyShortName, .CashChangeAmount = cashChangeAmount}
        End Function
    End Class

    ''' <summary>
    ''' PrinterName starts as "", and the margins and width start at 0.
    ''' </summary>
    Public Class ReceiptPrinterDetail_Data
        Public PrinterName As String = ""
        Public MarginLeft As Integer
        Public MarginTop As Integer
        Public PaperWidth As Integer
    End Class

    ''' <summary>
    ''' A Structure: the caller grows the logo array and reads the new, empty slot before filling it.
    ''' </summary>
    Public Structure HeaderLogo_Data
        Public SaleMode As Integer
        Public HeaderLogo As Image
        Public HeaderLogoPath As String
        Public HeaderLogoName As String

        Public Shared Function NewHeaderLogoData(ByVal saleMode As Integer, ByVal headerLogo As Image, ByVal headerLogoPath As String, ByVal headerLogoName As String) As HeaderLogo_Data
            Return New HeaderLogo_Data With {.SaleMode = saleMode, .HeaderLogo = headerLogo, .HeaderLogoPath = headerLogoPath, .HeaderLogoName = headerLogoName}
        End Function

        ''' <summary>
        ''' A logo entry for another sale mode that shares the logo of fromLogo.
        ''' </summary>
        Public Shared Function CopyNewLogoForSaleMode(ByVal saleMode As Integer, ByVal fromLogo As HeaderLogo_Data) As HeaderLogo_Data
            ' Image is a reference type, so the new entry points to the same Image object as
            ' fromLogo. Disposing it affects both entries.
            Return NewHeaderLogoData(saleMode, fromLogo.HeaderLogo, fromLogo.HeaderLogoPath, fromLogo.HeaderLogoName)
        End Function
    End Structure

    Public Class MagneticReaderProperty
        Public TrackDelimiterCharacter As String
        Public DataTrackNo As Integer
        Public MagneticReadingType As Integer
        Public StartDataPosition As Integer
        Public EndDataPosition As Integer
        Public PositionFromBack As Integer
        Public EndDataDelimiter As String

        ''' <summary>
        ''' Sets all seven fields from the arguments in the order they are declared.
        ''' </summary>
        Public Shared Function NewMagneticRederData(ByVal trackDelimiterCharacter As String, ByVal dataTrackNo As Integer, _
                                                    ByVal magneticReadingType As Integer, ByVal startDataPosition As Integer, _
                                                    ByVal endDataPosition As Integer, ByVal positionFromBack As Integer, _
                                                    ByVal endDataDelimiter As String) As MagneticReaderProperty
            Return New MagneticReaderProperty With {.TrackDelimiterCharacter = trackDelimiterCharacter, .DataTrackNo = dataTrackNo, _
                .MagneticReadingType = magneticReadingType, .StartDataPosition = startDataPosition, .EndDataPosition = endDataPosition, _
                .PositionFromBack = positionFromBack, .EndDataDelimiter = endDataDelimiter}
        End Function
    End Class

    ''' <summary>
    ''' A settings type that keeps the settings row it was built from (Nothing when there is none).
    ''' </summary>
    Public Class SettingsRow_Data
        ''' <summary>
        ''' Holds the DataRow object itself, so its values stay read from the DataTable it belongs
        ''' to.
        ''' </summary>
        Public SettingRow As DataRow

        ''' <summary>
        ''' dtSetting must not be Nothing. Only row 0 is kept, and any further rows are ignored.
        ''' </summary>
        Public Shared Function FirstRowOf(ByVal dtSetting As DataTable) As DataRow
            If dtSetting.Rows.Count = 0 Then
                Return Nothing
            End If
            Return dtSetting.Rows(0)
        End Function
    End Class

    ''' <summary>
    ''' Declares no members of its own. Everything comes from SettingsRow_Data.
    ''' </summary>
    Public Class MaterialBarCodeReadingSetting
        Inherits SettingsRow_Data
    End Class

    ''' <summary>
    ''' Like MaterialBarCodeReadingSetting, it adds nothing to SettingsRow_Data.
    ''' </summary>
    Public Class StaffTextBarCodeReadingSetting
        Inherits SettingsRow_Data
    End Class

    Public Class PrintQRConfig_Data
        Inherits SettingsRow_Data

        ''' <summary>
        ''' The QR settings keep the first row of dtConfig, or Nothing when it has no rows.
        ''' </summary>
        Public Shared Function NewQRConfig(ByVal dtConfig As DataTable) As PrintQRConfig_Data
            Return New PrintQRConfig_Data With {.SettingRow = FirstRowOf(dtConfig)}
        End Function
    End Class

    Public Class PrepaidConfig_Data
        Inherits SettingsRow_Data

        ''' <summary>
        ''' Keeps the first prepaid row, or Nothing when there are none.
        ''' </summary>
        Public Shared Function NewPrepaidConfig(ByVal dtConfig As DataTable) As PrepaidConfig_Data
            Return New PrepaidConfig_Data With {.SettingRow = FirstRowOf(dtConfig)}
        End Function
    End Class

    Public Class ExchangeCurrencyConfig_Data
        Inherits SettingsRow_Data

        ''' <summary>
        ''' Keeps the first exchange row, or Nothing when there are none.
        ''' </summary>
        Public Shared Function NewExchangeConfig(ByVal dtConfig As DataTable) As ExchangeCurrencyConfig_Data
            Return New ExchangeCurrencyConfig_Data With {.SettingRow = FirstRowOf(dtConfig)}
        End Function
    End Class

    Public Class ConvertNPromotionToBonusProduct_Data
        Public IsConvertData As Boolean
        ''' <summary>
        ''' Starts as an empty array, not Nothing, so Length is 0 before anything is set.
        ''' </summary>
        Public ConvertNPromotionID() As Integer = New Integer() {}
    End Class

    ''' <summary>
    ''' HasEVoucherFeature is False by default.
    ''' </summary>
    Public Structure EVoucherSetting
        Public HasEVoucherFeature As Boolean
    End Structure

    ''' <summary>
    ''' As a Structure, all fields start as False or 0 until set.
    ''' </summary>
    Public Structure DepositCashSetting
        Public HasDepositCashFeature As Boolean
        Public CalculateOnlyInCurrentSession As Boolean
        Public CurrentDepositAmount As Decimal
        Public CurrentCashSaleAmount As Decimal
    End Structure

    Public Class DepositSaleModeSetting_Data
    End Class

    Public Class Data_ExportMemberTextFileIndoSetting
    End Class

End Namespace
