' Holds shared query helpers that read and update order, payment, configuration and staff data in
' a MySQL database, using a CDBUtil and an open MySqlConnection that the caller supplies. No state
' is kept between calls. Each method builds an SQL string, runs it through DBUtil.List or
' DBUtil.sqlExecute, and turns the result into a table, row, flag, date, string or number. The
' payment listings share two helpers: StringForGetPayTypeNewField, which probes PayType so that
' optional columns come back as real values or constant defaults, and IntegerListForSQL, which
' normalizes comma-separated ID lists before they go into IN clauses. Several methods return SHOW
' FIELDS output so callers can adapt to the columns a table has, and several wrap their query in
' Try/Catch to return an empty table when it fails.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSDBSQLFront.POSUtilSQL
Imports pRoMiSeUtil.pRoMiSeUtil

''' <summary>
''' Every member is Shared and takes its database helper and connection as arguments, so the class
''' is used without an instance and opens or closes no connection itself.
''' </summary>
Friend Class FrontUtilMySQL


    ''' <summary>
    ''' Returns every row of PaymentAmountButton sorted by ButtonOrder, with PaymentAmount breaking
    ''' ties between buttons that share an order value.
    ''' </summary>
    Public Shared Function ListPaymentAmountButton(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection) As DataTable
        Dim sql As String
        Dim dt As DataTable

        sql = "Select * From PaymentAmountButton Order by ButtonOrder, PaymentAmount "
        dt = DBUtil.List(sql, objcnn)

        Return dt
    End Function

    ''' <summary>
    ''' Probes the PayType columns with SHOW FIELDS, which yields one row per column with its name
    ''' in Field, and builds two matching select-list fragments for 16 optional columns. The return
    ''' value uses the real column where it exists and a constant alias otherwise, so callers get
    ''' the same result shape on tables that lack newer columns. strForPayGroup is reset on entry
    ''' and always holds only the constant aliases, for header selects that carry no PayType values.
    ''' Both strings list the columns in the same order, which the UNION queries depend on.
    ''' </summary>
    Private Shared Function StringForGetPayTypeNewField(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByRef strForPayGroup As String) As String
        Dim sql As String
        Dim dtField As DataTable
        Dim drCheck() As DataRow
        Dim FieldList As String = ""
        strForPayGroup = ""

        sql = "Show Fields From PayType "
        dtField = DBUtil.List(sql, objcnn)

        ' MinimumCanPayPrice
        drCheck = dtField.Select("Field = 'MinimumCanPayPrice'")
        ' Every block follows this pattern: no matching Field row means the column is missing, so
        ' a literal aliased to the column name is selected instead. Example: on a table without
        ' MinimumCanPayPrice the fragment starts ", 0 as MinimumCanPayPrice " rather than ",
        ' MinimumCanPayPrice ".
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as MinimumCanPayPrice "
        Else
            FieldList &= ", MinimumCanPayPrice "
        End If
        ' The group fragment gets the constant in every case, keeping its column count equal to
        ' the return value's whatever the schema is.
        strForPayGroup &= ", 0 as MinimumCanPayPrice "

        ' MaximumCanPayPrice
        drCheck = dtField.Select("Field = 'MaximumCanPayPrice'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as MaximumCanPayPrice "
        Else
            FieldList &= ", MaximumCanPayPrice "
        End If
        strForPayGroup &= ", 0 as MaximumCanPayPrice "

        ' NoPrintReceiptCopy
        drCheck = dtField.Select("Field = 'NoPrintReceiptCopy'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as NoPrintReceiptCopy "
        Else
            FieldList &= ", NoPrintReceiptCopy "
        End If
        strForPayGroup &= ", 0 as NoPrintReceiptCopy "

        ' IsVoidFromEDC
        drCheck = dtField.Select("Field = 'IsVoidFromEDC'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as IsVoidFromEDC "
        Else
            FieldList &= ", IsVoidFromEDC "
        End If
        strForPayGroup &= ", 0 as IsVoidFromEDC "

        ' PayTypeProperty
        drCheck = dtField.Select("Field = 'PayTypeProperty'")
        ' PayTypeProperty falls back to an empty string literal rather than 0, in both fragments.
        If drCheck.Length = 0 Then
            FieldList &= ", '' as PayTypeProperty "
        Else
            FieldList &= ", PayTypeProperty "
        End If
        strForPayGroup &= ", '' as PayTypeProperty "

        ' IsPrintOtherReceipt
        drCheck = dtField.Select("Field = 'IsPrintOtherReceipt'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as IsPrintOtherReceipt "
        Else
            FieldList &= ", IsPrintOtherReceipt "
        End If
        strForPayGroup &= ", 0 as IsPrintOtherReceipt "
        ' DefaultCreditCardType
        drCheck = dtField.Select("Field = 'DefaultCreditCardType'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as DefaultCreditCardType "
        Else
            FieldList &= ", DefaultCreditCardType "
        End If
        strForPayGroup &= ", 0 as DefaultCreditCardType "

        ' DefaultBankName
        drCheck = dtField.Select("Field = 'DefaultBankName'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as DefaultBankName "
        Else
            FieldList &= ", DefaultBankName "
        End If
        strForPayGroup &= ", 0 as DefaultBankName "

        ' UseNoRoundingPrice
        drCheck = dtField.Select("Field = 'UseNoRoundingPrice'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as UseNoRoundingPrice "
        Else
            FieldList &= ", UseNoRoundingPrice "
        End If
        strForPayGroup &= ", 0 as UseNoRoundingPrice "

        ' AdjustAmountToPayType
        drCheck = dtField.Select("Field = 'AdjustAmountToPayType'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as AdjustAmountToPayType "
        Else
            FieldList &= ", AdjustAmountToPayType "
        End If
        strForPayGroup &= ", 0 as AdjustAmountToPayType "

        ' OtherReceiptSkipExcludeVATAndServiceCharge
        drCheck = dtField.Select("Field = 'OtherReceiptSkipExcludeVATAndServiceCharge'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as OtherReceiptSkipExcludeVATAndServiceCharge "
        Else
            FieldList &= ", OtherReceiptSkipExcludeVATAndServiceCharge "
        End If
        strForPayGroup &= ", 0 as OtherReceiptSkipExcludeVATAndServiceCharge "

        ' OtherReceiptHasCashInProductID
        drCheck = dtField.Select("Field = 'OtherReceiptHasCashInProductID'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as OtherReceiptHasCashInProductID "
        Else
            FieldList &= ", OtherReceiptHasCashInProductID "
        End If
        strForPayGroup &= ", 0 as OtherReceiptHasCashInProductID "

        ' OtherReceiptPrinterID
        drCheck = dtField.Select("Field = 'OtherReceiptPrinterID'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as OtherReceiptPrinterID "
        Else
            FieldList &= ", OtherReceiptPrinterID "
        End If
        strForPayGroup &= ", 0 as OtherReceiptPrinterID "

        ' IsDisplayCashChange
        drCheck = dtField.Select("Field = 'IsDisplayCashChange'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as IsDisplayCashChange "
        Else
            FieldList &= ", IsDisplayCashChange "
        End If
        strForPayGroup &= ", 0 as IsDisplayCashChange "

        ' IsManualEVoucher
        drCheck = dtField.Select("Field = 'IsManualEVoucher'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as IsManualEVoucher "
        Else
            FieldList &= ", IsManualEVoucher "
        End If
        strForPayGroup &= ", 0 as IsManualEVoucher "

        ' RequireAuthorize
        drCheck = dtField.Select("Field = 'RequireAuthorize'")
        If drCheck.Length = 0 Then
            FieldList &= ", 0 as RequireAuthorize "
        Else
            FieldList &= ", RequireAuthorize "
        End If
        strForPayGroup &= ", 0 as RequireAuthorize "

        ' Every fragment starts with a comma, so the result is appended directly after the last
        ' fixed column of a select list and before its From clause. Adding a column here means
        ' adding it to both strings at the same position.
        Return FieldList

    End Function

    ''' <summary>
    ''' Normalizes a comma-separated ID list for an IN clause by parsing each item as an Int32 with
    ''' invariant culture and writing it back. Example: " 3, 07 ,12" becomes "3,7,12". An empty
    ''' string, an empty item as in "3,,5", or any non-numeric item throws FormatException. A value
    ''' outside the Int32 range throws OverflowException. Either way the calling query is not built.
    ''' </summary>
    Private Shared Function IntegerListForSQL(ByVal idList As String) As String
        Dim ids() As String = idList.Split(","c)
        For i As Integer = 0 To ids.Length - 1
            ids(i) = Integer.Parse(ids(i).Trim(), Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
        Next
        Return String.Join(",", ids)
    End Function

    ''' <summary>
    ''' Lists the requested pay types plus one header row per pay-type group, all as a single UNION
    ''' query. viewPayType 2 keeps only IsOtherReceipt = 0 rows, 3 keeps only IsOtherReceipt = 1
    ''' rows, and 1 or any other value keeps both. paymentType is a comma-separated ID list. langID
    ''' selects the group-name language, and 0 is treated as 1.
    ''' </summary>
    Public Shared Function ListAvailablePayment(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                            ByVal paymentType As String, ByVal langID As Integer, _
                                            ByVal viewPayType As Integer) As DataTable
        Dim sql As String
        Dim newField As String
        Dim strForPayGroup As String
        Dim isFrontPayType As Boolean
        Dim isOtherReceiptType As Boolean
        Dim conditionIsOtherReceiptFilter As String
        Dim sqlFrom As String

        If langID = 0 Then
            langID = 1
        End If
        ' Parsing first means a malformed ID list throws before any query runs, including the SHOW
        ' FIELDS probe.
        paymentType = IntegerListForSQL(paymentType)
        strForPayGroup = ""
        ' The probe runs on every call, so each listing costs one extra SHOW FIELDS round trip.
        newField = StringForGetPayTypeNewField(DBUtil, objcnn, strForPayGroup)

        Select Case viewPayType
            Case 1
                isFrontPayType = True
                isOtherReceiptType = True
            Case 2
                isFrontPayType = True
                isOtherReceiptType = False
            Case 3
                isFrontPayType = False
                isOtherReceiptType = True
            Case Else
                isFrontPayType = True
                isOtherReceiptType = True
        End Select

        conditionIsOtherReceiptFilter = ""
        ' Get for Non Other Receipt

        sqlFrom = ""
        ' First arm: non-deleted pay types with IsOtherReceipt = 0. The two document-type columns
        ' are fixed at 0 because these rows are not joined to any document table.
        If isFrontPayType Then
            sql = "Select TypeID as PayTypeID, PayTypeCode, DisplayName, IsVAT, IsOtherReceipt, IsPrepaid, IsRequire, " & _
                   " IsOpenDrawer, PrepaidDiscountPercent, 0 as SaleDocumentTypeID, 0 as VoidDocumentTypeID, PayTypeGroupID, " & _
                   " DefaultPayPrice, IsFixPrice, MaxNoPayInTransaction, NotCheckSamePaymentDetail, IsDisplayNameByOriginalPayType, " & _
                   " PayTypeFunction, 0 as IsReachMaxNoPayment,  CanEditDeletePaymentInMultiple, PayTypeOrdering, ConvertPayTypeTo, EDCType " & newField & _
                   "From PayType Where TypeID IN (" & paymentType & _
                   ") AND Deleted = 0 AND IsOtherReceipt = 0 "
            ' Each arm ends in UNION because the group-header select is always appended last. When
            ' only the second arm runs, sqlFrom starts empty and &= simply builds it.
            sqlFrom = sql & "UNION "
        End If

        If isOtherReceiptType Then
            ' Second arm: other-receipt pay types inner-joined to PaymentTypeMaterialDocument. A
            ' pay type without a document row is left out, and one with several document rows
            ' yields one row per document.
            sql = "Select pt.TypeID as PayTypeID, pt.PayTypeCode, pt.DisplayName, pt.IsVAT, pt.IsOtherReceipt, " & _
                   " pt.IsPrepaid, pt.IsRequire, pt.IsOpenDrawer, pt.PrepaidDiscountPercent, pmd.SaleDocumentTypeID, pmd.VoidDocumentTypeID, " & _
                   " pt.PayTypeGroupID, pt.DefaultPayPrice, pt.IsFixPrice, pt.MaxNoPayInTransaction, pt.NotCheckSamePaymentDetail, " & _
                   " pt.IsDisplayNameByOriginalPayType, pt.PayTypeFunction, " & _
                   " 0 as IsReachMaxNoPayment, pt.CanEditDeletePaymentInMultiple, pt.PayTypeOrdering, pt.ConvertPayTypeTo, pt.EDCType " & newField & _
                   "From PayType pt, PaymentTypeMaterialDocument pmd Where pt.TypeID IN (" & paymentType & _
                   ") AND pt.Deleted = 0 AND  IsOtherReceipt = 1 AND pt.TypeID = pmd.PayTypeID "
            sqlFrom &= sql & "UNION "
        End If

        ' The header arm gets its own IsOtherReceipt filter, so a group header appears only when a
        ' requested, non-deleted pay type of the chosen kind belongs to that group.
        If isFrontPayType And isOtherReceiptType Then
            conditionIsOtherReceiptFilter = ""
        ElseIf isFrontPayType And (Not isOtherReceiptType) Then
            conditionIsOtherReceiptFilter = " AND pt.IsOtherReceipt = 0 "
        ElseIf (Not isFrontPayType) And isOtherReceiptType Then
            conditionIsOtherReceiptFilter = " AND pt.IsOtherReceipt = 1 "
        End If

        ' Header arm: one row per group (DISTINCT) with PayTypeID -1. PayTypeGroupName sits third,
        ' so it lands in the DisplayName column, because MySQL names UNION columns after the first
        ' select. Every other column is 0, plus strForPayGroup, so the column counts match. Groups
        ' with PayTypeGroupID 0 get no header. The final ORDER BY applies to the whole union, so a
        ' header (PayTypeOrdering 0, PayTypeID -1) sorts ahead of members of its group whose
        ' PayTypeOrdering is 0 or more.
        sql = sqlFrom & _
        "Select Distinct -1 as PayTypeID, '' as PayTypeCode, ptg.PayTypeGroupName, 0 as IsVAT, " & _
        " 0 as IsOtherReceipt, 0 as IsPrepaid, 0 as IsRequire, 0 as IsOpenDrawer, 0 as PrepaidDiscountPercent, " & _
        " 0 as SaleDocumentTypeID, 0 as VoidDocumentTypeID, ptg.PayTypeGroupID, " & _
         " 0 as DefaultPayPrice, 0 as IsFixPrice, 0 as MaxNoPayInTransaction, 0 as NotCheckSamePaymentDetail, " & _
         " 0 as IsDisplayNameByOriginalPayType, 0 as PayTypeFunction, " & _
         " 0 as IsReachMaxNoPayment, 0 as CanEditDeletePaymentInMultiple, 0 as PayTypeOrdering, 0 as ConvertPayTypeTo, 0 as EDCType " & _
         strForPayGroup & _
         "From PayType pt, PayTypeGroup ptg Where pt.TypeID IN (" & paymentType & _
         ") AND pt.Deleted = 0 AND pt.PayTypeGroupID <> 0 AND " & _
         " pt.PayTypeGroupID = ptg.PayTypeGroupID AND ptg.LangID = " & langID & conditionIsOtherReceiptFilter & _
         " Order by PayTypeGroupID, PayTypeOrdering, PayTypeID, DisplayName "

        Dim dt As DataTable
        dt = DBUtil.List(sql, objcnn)

        Return dt
    End Function

    ''' <summary>
    ''' Returns the pay types in the ID list as two UNION arms: non-other-receipt rows with document
    ''' IDs of 0, and other-receipt rows joined to PaymentTypeMaterialDocument, both with the
    ''' optional columns. No group header rows are produced. The column order differs from
    ''' ListAvailablePayment, with NotCheckSamePaymentDetail and IsDisplayNameByOriginalPayType
    ''' right after IsOpenDrawer, so consumers should read columns by name.
    ''' </summary>
    Public Shared Function ListPaymentDetail(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                            ByVal payTypeID As String, ByVal langID As Integer) As DataTable
        Dim sql As String
        Dim newField As String
        Dim strForPayGroup As String

        ' A malformed list throws here, before any SQL runs.
        payTypeID = IntegerListForSQL(payTypeID)

        ' Get for Non Other Receipt
        strForPayGroup = ""

        newField = StringForGetPayTypeNewField(DBUtil, objcnn, strForPayGroup)

        ' Both arms list the same columns in the same order, as UNION requires, and each gets the
        ' optional-column fragment appended.
        sql = "Select TypeID as PayTypeID, PayTypeCode, DisplayName, IsVAT, IsOtherReceipt, IsPrepaid, IsRequire, " & _
               " IsOpenDrawer, NotCheckSamePaymentDetail, IsDisplayNameByOriginalPayType, PrepaidDiscountPercent, 0 as SaleDocumentTypeID, " & _
               " 0 as VoidDocumentTypeID, PayTypeGroupID, " & _
               " DefaultPayPrice, IsFixPrice, MaxNoPayInTransaction, PayTypeFunction, 0 as IsReachMaxNoPayment, " & _
               " CanEditDeletePaymentInMultiple, PayTypeOrdering, ConvertPayTypeTo, EDCType " & newField & _
               "From PayType Where TypeID IN (" & payTypeID & ") AND IsOtherReceipt = 0 " & _
               " UNION " & _
               "Select pt.TypeID as PayTypeID, pt.PayTypeCode, pt.DisplayName, pt.IsVAT, pt.IsOtherReceipt, " & _
               " pt.IsPrepaid, pt.IsRequire, pt.IsOpenDrawer, pt.NotCheckSamePaymentDetail, " & _
               " pt.IsDisplayNameByOriginalPayType, pt.PrepaidDiscountPercent, pmd.SaleDocumentTypeID, pmd.VoidDocumentTypeID, " & _
               " pt.PayTypeGroupID, pt.DefaultPayPrice, pt.IsFixPrice, pt.MaxNoPayInTransaction, pt.PayTypeFunction, " & _
               " 0 as IsReachMaxNoPayment, pt.CanEditDeletePaymentInMultiple, pt.PayTypeOrdering, pt.ConvertPayTypeTo, pt.EDCType " & newField & _
               "From PayType pt, PaymentTypeMaterialDocument pmd Where " & _
               "pt.TypeID IN (" & payTypeID & ") AND IsOtherReceipt = 1 AND pt.TypeID = pmd.PayTypeID "



        Dim dt As DataTable
        dt = DBUtil.List(sql, objcnn)

        Return dt
    End Function

    ''' <summary>
    ''' Looks up non-deleted pay types by code in one select, with no IsOtherReceipt filter and no
    ''' document join. SaleDocumentTypeID and VoidDocumentTypeID are therefore always 0 here, even
    ''' for other-receipt types. The code passes through ReplaceSuitableStringForSQL before being
    ''' placed between quotes. Several rows come back if several non-deleted pay types share the
    ''' code.
    ''' </summary>
    Public Shared Function GetPaymentDetailByPayTypeCode(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                            ByVal payTypeCode As String, ByVal langID As Integer) As DataTable
        Dim sql As String
        Dim newField As String
        Dim strForPayGroup As String
        Dim dt As DataTable

        ' Get for Non Other Receipt
        strForPayGroup = ""

        newField = StringForGetPayTypeNewField(DBUtil, objcnn, strForPayGroup)

        sql = "Select TypeID as PayTypeID, PayTypeCode, DisplayName, IsVAT, IsOtherReceipt, IsPrepaid, IsRequire, " & _
               " IsOpenDrawer, NotCheckSamePaymentDetail, IsDisplayNameByOriginalPayType, PrepaidDiscountPercent, 0 as SaleDocumentTypeID, " & _
               " 0 as VoidDocumentTypeID, PayTypeGroupID, " & _
               " DefaultPayPrice, IsFixPrice, MaxNoPayInTransaction, PayTypeFunction, 0 as IsReachMaxNoPayment, " & _
               " CanEditDeletePaymentInMultiple, PayTypeOrdering, ConvertPayTypeTo, EDCType " & newField & _
               "From PayType Where PayTypeCode = '" & ReplaceSuitableStringForSQL(payTypeCode) & "' AND Deleted = 0 "

        dt = DBUtil.List(sql, objcnn)

        Return dt
    End Function

    ''' <summary>
    ''' Returns all entries of one FrontConfigSetting section. The name passes through
    ''' ReplaceSuitableStringForSQL before quoting, and an unknown section gives an empty table.
    ''' </summary>
    Public Shared Function GetFrontConfigSetting(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                 ByVal sectionName As String) As DataTable
        Dim sql As String
        Dim dt As DataTable

        sql = "Select * From FrontConfigSetting Where SectionName = '" & ReplaceSuitableStringForSQL(sectionName) & "' "
        dt = DBUtil.List(sql, objcnn)

        Return dt
    End Function

    ''' <summary>
    ''' Adds one entry row and returns what DBUtil.sqlExecute returns. No check is made here for an
    ''' existing entry with the same section and entry name.
    ''' </summary>
    Public Shared Function InsertDataToFrontConfigSetting(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                ByVal sectionName As String, ByVal entryName As String, ByVal value As String) As Integer
        Dim sql As String

        sql = "Insert INTO FrontConfigSetting(SectionName, EntryName, Value) VALUES('" & _
            ReplaceSuitableStringForSQL(sectionName) & "','" & _
            ReplaceSuitableStringForSQL(entryName) & "', '" & _
            ReplaceSuitableStringForSQL(value) & "') "

        Return DBUtil.sqlExecute(sql, objcnn)
    End Function

    ''' <summary>
    ''' Returns every DiscountPriority row in ascending Priority order. Rows with equal Priority
    ''' have no defined order among themselves.
    ''' </summary>
    Public Shared Function GetDiscountPriority(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection) As DataTable
        Dim sql As String
        Dim dt As DataTable

        sql = "Select * From DiscountPriority Order by Priority "
        dt = DBUtil.List(sql, objcnn)

        Return dt
    End Function

    ''' <summary>
    ''' Finds the working session date for a shop. It takes the latest SessionDate among days not
    ''' yet ended; failing that, the latest ended day; failing that, Date.MinValue when the shop has
    ''' no usable session rows.
    ''' </summary>
    Public Shared Function GetCurrentSessionDate(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                 ByVal shopID As Integer) As Date

        Dim sql As String
        Dim dt As DataTable

        sql = "Select * From SessionEndDayDetail Where ProductLevelID = " & shopID & " AND IsEndDay = 0 Order By SessionDate DESC "
        dt = DBUtil.List(sql, objcnn)

        If dt.Rows.Count = 0 Then
            ' MAX over no matching rows still returns one row holding NULL. That is why the NULL
            ' check below, not the row count, catches a shop with no ended days.
            sql = "Select Max(SessionDate) as SessionDate From SessionEndDayDetail Where ProductLevelID = " & shopID & " AND IsEndDay = 1 "
            dt = DBUtil.List(sql, objcnn)
            If dt.Rows.Count = 0 Then
                Return Date.MinValue
            Else
                If IsDBNull(dt.Rows(0)("SessionDate")) Then
                    Return Date.MinValue
                Else
                    Return dt.Rows(0)("SessionDate")
                End If
            End If
        Else
            ' The descending sort puts the most recent open session date in the first row.
            Return dt.Rows(0)("SessionDate")
        End If

    End Function

    ''' <summary>
    ''' Chooses the stock-to-inventory ID for a computer: the StockToInvID in its ComputerAccess
    ''' row, or shopID itself when there is no row or the stored value is 0. Example: for shop 5 and
    ''' computer 2, StockToInvID 0 gives 5 and StockToInvID 12 gives 12.
    ''' </summary>
    Public Shared Function GetComputerStockToInvID(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                  ByVal shopID As Integer, ByVal comID As Integer) As Integer
        Dim sql As String
        Dim dt As DataTable

        sql = "Select StockToInvID FROM ComputerAccess Where " & _
              " ProductLevelID = " & shopID & " AND ComputerID = " & comID

        dt = DBUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return shopID
        Else
            If dt.Rows(0)("StockToInvID") = 0 Then
                Return shopID
            Else
                Return dt.Rows(0)("StockToInvID")
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the device name of a non-deleted printer, or an empty string when no such printer
    ''' exists.
    ''' </summary>
    Public Shared Function GetPrinterName(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByVal printerID As Integer) As String
        Dim sql As String
        Dim fieldName As String

        ' Windows 9x-family platforms read PrinterDeviceNameFor98 but alias it to
        ' PrinterDeviceName, so the single column lookup at the end works on every platform.
        ' NT-based and all other platforms read PrinterDeviceName directly.
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32NT
                fieldName = "PrinterDeviceName "
            Case PlatformID.Win32Windows
                fieldName = "PrinterDeviceNameFor98 as PrinterDeviceName "
            Case Else
                fieldName = "PrinterDeviceName "
        End Select

        sql = "Select PrinterID, " & fieldName & "From Printers Where Deleted = 0 AND PrinterID = " & printerID
        Dim dt As DataTable = DBUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return ""
        Else
            Return dt.Rows(0)("PrinterDeviceName")
        End If
    End Function


    ''' <summary>
    ''' Returns the Language row for langID; an unknown ID gives an empty table.
    ''' </summary>
    Public Shared Function GetLanguageDetail(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                         ByVal langID As Integer) As DataTable
        Dim sql As String

        sql = "Select * From Language Where LangID = " & langID
        Dim dt As DataTable = DBUtil.List(sql, objCnn)

        Return dt
    End Function

    ''' <summary>
    ''' Reads one non-deleted staff member with the role name, exposing the role fields as GroupID
    ''' and GroupName and the name fields as FirstName and LastName. Because of the inner join to
    ''' StaffRole, a staff member whose role row is missing comes back as an empty table, just like
    ''' an unknown or deleted staff ID.
    ''' </summary>
    Public Shared Function GetStaffDetail(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                         ByVal staffID As Integer) As DataTable
        Dim sql As String

        sql = "Select s.StaffID, s.StaffRoleID as GroupID, s.StaffFirstName as FirstName, " & _
        " s.StaffLastName as LastName, s.Activated, s.LastUseDate, s.StaffCode, sr.StaffRoleName as GroupName From Staffs s, StaffRole sr Where s.StaffID = " & staffID & _
        " AND s.StaffRoleID = sr.StaffRoleID ANd s.Deleted = 0"


        Dim dt As DataTable = DBUtil.List(sql, objCnn)

        Return dt
    End Function

    ''' <summary>
    ''' Returns every row of PMS_PaymentToPMSSystem. Any exception from the query is swallowed and a
    ''' new DataTable with no columns is returned, so callers should test Rows.Count before reading
    ''' a column by name.
    ''' </summary>
    Public Shared Function GetPayTypeSendToPMS(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select * From PMS_PaymentToPMSSystem "
        Dim dt As DataTable

        Try
            dt = DBUtil.List(sql, objCnn)
        Catch ex As Exception
            dt = New DataTable
        End Try


        Return dt
    End Function


    ''' <summary>
    ''' Returns the PMSCMC_PaymentMapping rows for one shop where IsChargeToRoom holds any nonzero
    ''' value.
    ''' </summary>
    Public Shared Function ListCMCPMSPaymentChargeToRoom(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                         ByVal shopID As Integer) As DataTable

        Dim sql As String = "Select * From PMSCMC_PaymentMapping Where IsChargeToRoom <> 0 AND ProductLevelID = " & shopID
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Reads only the row with ID 1; an empty table means that row does not exist.
    ''' </summary>
    Public Shared Function GetPMSCMCConfig(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable

        Dim sql As String = "Select * From PMSCMC_ConfigSetting Where ID = 1 "
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Reads the name, queue name and member discount ID of one transaction, from
    ''' OrderTransactionFront when isFrontTable is True and from OrderTransaction otherwise.
    ''' TransactionID and ComputerID are both matched, as everywhere in this class where
    ''' transactions are looked up, joined or deleted.
    ''' </summary>
    Public Shared Function GetTransactionCustomer(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                 ByVal transID As Integer, ByVal comID As Integer, _
                                                 ByVal isFrontTable As Boolean) As DataTable
        Dim sql As String
        Dim orderTransactionTable As String
        ' Each table name carries a trailing space so it does not run into the following Where
        ' keyword.
        If isFrontTable Then
            orderTransactionTable = "OrderTransactionFront "
        Else
            orderTransactionTable = "OrderTransaction "
        End If
        sql = "Select TransactionName, QueueName, MemberDiscountID From " & _
                    orderTransactionTable & "Where TransactionID = " & transID & _
                    " AND ComputerID = " & comID

        Dim dt As DataTable
        dt = DBUtil.List(sql, objCnn)

        Return dt
    End Function

    ''' <summary>
    ''' Returns one member with the group name. Because of the inner join, a member whose
    ''' MemberGroupID has no MemberGroup row is not returned.
    ''' </summary>
    Public Shared Function GetMemberCustomerDetail(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                         ByVal memberID As Integer) As DataTable
        Dim sql As String

        sql = "Select m.MemberID, m.MemberCode, m.MemberGroupID, mg.MemberGroupName, " & _
        " m.MemberFirstName, m.MemberLastName From Members m, MemberGroup mg Where m.MemberID = " & memberID & _
        " AND m.MemberGroupID = mg.MemberGroupID "


        Dim dt As DataTable = DBUtil.List(sql, objCnn)

        Return dt

    End Function

    ''' <summary>
    ''' Returns the first WirelessProperty row for the product level, or Nothing when none exists,
    ''' so callers must check for Nothing before reading fields.
    ''' </summary>
    Public Shared Function GetWirelessProperty(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer) As DataRow
        Dim dt As DataTable
        Dim sql As String

        sql = "Select * From WirelessProperty Where ProductLevelID = " & productLevelID
        dt = dbUtil.List(sql, objCnn)
        If dt.Rows.Count = 0 Then
            Return Nothing
        Else
            Return dt.Rows(0)
        End If
    End Function

    ''' <summary>
    ''' Purges front-side order data. Every OrderTransactionFront row with status 9 and SaleDate on
    ''' or before holdOrderDate, or with status 1 and SaleDate strictly before saleDate, is deleted
    ''' along with its rows in ten related tables. Example: with saleDate set to today, a status-1
    ''' transaction from today survives and one from yesterday is removed.
    ''' </summary>
    Public Shared Function DeleteHoldTransactionAndYesterdayTransaction(ByVal dbUtil As CDBUtil, _
                                        ByVal objCnn As MySqlConnection, ByVal holdOrderDate As Date, _
                                        ByVal saleDate As Date) As Integer


        Dim sql As String

        ' FormatDateForMySQL output is concatenated without added quotes around it.
        sql = "Select TransactionID, ComputerID From OrderTransactionFront Where (TransactionStatusID = " & _
              9 & " AND " & _
                  "  SaleDate <= " & FormatDateForMySQL(holdOrderDate) & ") OR " & _
                  " (TransactionStatusID = " & 1 & " AND " & _
                  "   SaleDate < " & FormatDateForMySQL(saleDate) & ") Order by ComputerID "

        ' The whole candidate list is read before any delete, so removing rows inside the loop
        ' does not disturb the iteration.
        Dim dt As DataTable = dbUtil.List(sql, objCnn)
        Dim i As Integer
        Dim transCondition As String

        For i = 0 To dt.Rows.Count - 1
            ' Every delete matches on both TransactionID and ComputerID, so a transaction with the
            ' same ID from another computer is left alone.
            transCondition = "Where TransactionID = " & dt.Rows(i)("TransactionID") & _
            " AND ComputerID = " & dt.Rows(i)("ComputerID")

            ' Delete Order Transaction Table
            sql = "Delete From OrderTransactionFront " & transCondition
            ' Each statement runs on its own. An exception from one stops the loop with the
            ' earlier deletes already applied, and nothing here groups them into one database
            ' transaction.
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Transaction Summary Table
            sql = "Delete From OrderTransactionSummaryTemp " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Detail Table
            sql = "Delete From OrderDetailFront " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' OrderUnSelectComponent
            sql = "Delete From OrderUnSelectComponent " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Discount Detail
            sql = "Delete From OrderDiscountDetailFront " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Detail Calculate Price Tax
            sql = "Delete From OrderDetailPriceCalculateTemp " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Discount Calculate Price Other Discount
            sql = "Delete From OrderDetailPriceOtherDiscountTemp " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Product Set Link Detail Front
            sql = "Delete From OrderProductSetLinkDetailFront " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Delete Order Voucher Discount Detail Front
            sql = "Delete From OrderVoucherDiscountDetailFront " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Pay By Voucher Front
            sql = "Delete From PayByVoucherFront " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

            ' Pay Detail Front
            sql = "Delete From PayDetailFront " & transCondition
            dbUtil.sqlExecute(sql, objCnn)

        Next
    End Function


    ''' <summary>
    ''' Returns all rows of MagneticCardReaderSetting, with no filter or ordering.
    ''' </summary>
    Public Shared Function GetMagneticCardReaderProperty(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select * From MagneticCardReaderSetting "
        Return dbUtil.List(sql, objCnn)

    End Function

    Public Shared Function GetStaffTextBarCodeReaderProperty(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select * From TextUserNameBarCodeReadingSetting "
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Returns non-deleted question definitions in QDDOrdering order, with QDDID breaking ties so
    ''' the order is stable.
    ''' </summary>
    Public Shared Function ListQuestionUDDData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String
        sql = "Select * From QuestionDefineData Where Deleted = 0 Order By QDDOrdering, QDDID "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Returns the options of all questions, with no Deleted filter, sorted by QDDID and then
    ''' OptionID so each question's options are contiguous.
    ''' </summary>
    Public Shared Function ListAllQuestionUDDOption(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String
        sql = "Select * From QuestionDefineOption Order By QDDID, OptionID "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Reads the deposit settings with product names by joining Products twice, once for
    ''' DepositProductID and once for DepositToProductID. A setting whose product row is missing
    ''' drops out of the inner join. Any query failure returns an empty table with no columns.
    ''' </summary>
    Public Shared Function GetDepositProductID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select d.*, p1.ProductName as DepositProductName, p2.ProductName as DepositToProductName" & _
            " From DepositProductSetting d, Products p1, Products p2 Where d.DepositProductID = p1.ProductID AND d.DepositToProductID = p2.ProductID "
        Try
            Return dbUtil.List(sql, objCnn)
        Catch ex As Exception
            Return New DataTable
        End Try
        
    End Function

    ''' <summary>
    ''' Reports whether any activated reward-point setting covers saleDate: one that started on or
    ''' before it and has no end or ends on or after it. saleDate is concatenated unquoted, so the
    ''' caller must pass a complete SQL date expression such as an already quoted literal.
    ''' </summary>
    Public Shared Function HasRewardPointFeature(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                 ByVal saleDate As String) As Boolean
        Dim sql As String
        Dim dt As DataTable

        sql = "Select * From RewardPointSetting Where Activated = 1 AND StartPointTime <= " & saleDate & " AND " & _
                " ((EndPointTime IS NULL) OR (EndPointTime >= " & saleDate & "))"
        dt = dbUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True when at least one PrinterByTableZone row belongs to a zone of the shop. All
    ''' matching rows are fetched just to test that one exists.
    ''' </summary>
    Public Shared Function HasPrinterInPrinterByTableZone(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                 ByVal shopID As Integer) As Boolean
        Dim sql As String
        Dim dt As DataTable

        sql = "Select pz.* From TableZone tz, PrinterByTableZone pz Where " & _
              "tz.ShopID = " & shopID & " AND pz.ZoneID = tz.ZoneID "
        dt = dbUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function


    Public Shared Function GetMaterialBarCodeReadingSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select * From MaterialBarCodeReadingSetting "
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Changes every OrderTransactionFront row of the computer from status 1 to status 9 and
    ''' returns DBUtil.sqlExecute's result. Only ComputerID and status are matched.
    ''' </summary>
    Public Shared Function AutoConvertTransactionOpenStatusToHoldStatus(ByVal DBUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                        ByVal shopID As Integer, ByVal comID As Integer) As Integer
        Dim sql As String

        sql = "Update OrderTransactionFront Set TransactionStatusID = " & 9 & _
              " Where TransactionStatusID = " & 1 & " AND ComputerID = " & comID
        Return DBUtil.sqlExecute(sql, objCnn)


    End Function

    ''' <summary>
    ''' Returns True when the shop has at least one non-deleted product with CanReturnProduct = 1.
    ''' It finds these by walking from ProductGroup to ProductDept to Products through their IDs.
    ''' </summary>
    Public Shared Function ShopHasReturnProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                ByVal shopID As Integer) As Boolean
        Dim sql As String

        sql = "Select ProductID From ProductGroup pg, ProductDept pd, Products p Where " & _
              "pg.ProductLevelID = " & shopID & " AND pg.ProductGroupID = pd.ProductGroupID AND " & _
              " pd.ProductDeptID = p.ProductDeptID AND p.Deleted = 0 AND p.CanReturnProduct = 1 "

        Dim dt As DataTable = dbUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reads PropertyTextValue from the ProgramPropertyValue row with ProgramTypeID 2, PropertyID 9
    ''' and KeyID 1. It returns an empty string when that row is missing or the value is NULL.
    ''' </summary>
    Public Shared Function GetTabletResourceFolder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As String
        Dim sql As String

        sql = "Select * From ProgramPropertyValue Where ProgramTypeID = 2 AND PropertyID = " & _
        9 & " AND KeyID = 1 "

        Dim dt As DataTable = dbUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return ""
        Else
            If IsDBNull(dt.Rows(0)("PropertyTextValue")) Then
                Return ""
            Else
                Return dt.Rows(0)("PropertyTextValue")
            End If
        End If
    End Function

    ''' <summary>
    ''' Sums PayDetail amounts with PayTypeID 1 for status-2 transactions on saleDate in the shop
    ''' that were closed on closeComID. A sessionID above 0 restricts the sum to that session; 0 or
    ''' less counts every session of the day. saleDate is concatenated unquoted, as in
    ''' HasRewardPointFeature.
    ''' </summary>
    Public Shared Function DepositCash_GetCurrentTotalCashAmount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                        ByVal saleDate As String, ByVal shopID As Integer, ByVal closeComID As Integer, _
                                        ByVal sessionID As Integer) As Decimal
        Dim sql As String

        ' Detail rows are joined on both TransactionID and ComputerID, so payments from another
        ' computer's transaction with the same ID are not counted.
        sql = "Select Sum(pd.Amount) as CashAmount From OrderTransaction ot, PayDetail pd Where " & _
        "ot.TransactionID = pd.TransactionID AND ot.ComputerID = pd.ComputerID AND " & _
         " ot.SaleDate = " & saleDate & " AND ot.ShopID = " & shopID & _
         " AND ot.CloseComputerID = " & closeComID & " AND  pd.PayTypeID = " & 1 & _
         " AND ot.TransactionStatusID = " & 2

        If sessionID > 0 Then
            sql &= " AND ot.SessionID = " & sessionID & " "
        End If

        Dim dt As DataTable = dbUtil.List(sql, objCnn)

        ' SUM over no rows gives one NULL row, which the NULL test turns into 0. Example: two
        ' matching payments of 100.50 and 49.50 return 150.00.
        If dt.Rows.Count = 0 Then
            Return 0
        Else
            If Not IsDBNull(dt.Rows(0)("CashAmount")) Then
                Return dt.Rows(0)("CashAmount")
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Sums CashOutPrice of CashOutType 5 detail rows from status-2 cash-out transactions dated
    ''' saleDate in the shop. Unlike the cash total, it filters on the transaction's own ComputerID
    ''' (sessionComputerID), not on a closing computer. A sessionID above 0 adds a session filter,
    ''' and a NULL sum from no rows is returned as 0.
    ''' </summary>
    Public Shared Function DepositCash_GetTotalDepositAmount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                        ByVal saleDate As String, ByVal shopID As Integer, ByVal sessionID As Integer, _
                                        ByVal sessionComputerID As Integer) As Decimal
        Dim sql As String

        sql = "Select Sum(CashOutPrice) as DepositAmount From CashOutOrderTransaction ct, CashOutOrderDetail co Where " & _
              "ct.TransactionID = co.TransactionID AND ct.ComputerID = co.ComputerID AND " & _
              " ct.CashOutDate = " & saleDate & " AND ct.ShopID = " & shopID & _
              " AND ct.TransactionStatusID = " & 2 & " AND  co.CashOutType = " & 5 & _
              " AND ct.ComputerID = " & sessionComputerID
        If sessionID > 0 Then
            sql &= " AND SessionID = " & sessionID
        End If


        Dim dt As DataTable = dbUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return 0
        Else
            If Not IsDBNull(dt.Rows(0)("DepositAmount")) Then
                Return dt.Rows(0)("DepositAmount")
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns active, non-deleted income types ordered by SaleMode and then IncomeCode. A failing
    ''' query returns an empty table with no columns.
    ''' </summary>
    Public Shared Function GetOtherIncomeSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select * From OtherIncomeType Where Activated = 1 AND Deleted = 0 Order By SaleMode, IncomeCode "
        Try
            Return dbUtil.List(sql, objCnn)
        Catch ex As Exception
            Return New DataTable
        End Try

    End Function

    ''' <summary>
    ''' Fills the three ByRef tables with SHOW FIELDS output for the history tables, one row per
    ''' column with its name in Field, so the caller can test which columns exist.
    ''' </summary>
    Public Shared Sub GetHistoryFieldData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByRef dtHistoryOfChangeDetailField As DataTable, _
                                          ByRef dtHistoryOfMoveDetailField As DataTable, _
                                          ByRef dtHistoryOfMoveTableField As DataTable)

        Dim sql As String

        sql = "Show Fields From HistoryOfChangeDetailSubmitOrder "
        dtHistoryOfChangeDetailField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From HistoryOfMoveOrderDetail "
        dtHistoryOfMoveDetailField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From HistoryOfMoveTable "
        dtHistoryOfMoveTableField = dbUtil.List(sql, objCnn)
    End Sub

    ''' <summary>
    ''' Does the same for the front transaction tables. The five ByRef tables receive the column
    ''' lists of the order detail, product-set link, payment, voucher payment and other-income
    ''' tables. The return value holds the columns of OrderTransactionFront.
    ''' </summary>
    Public Shared Function GetTransactionFieldData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByRef dtOrderDetailField As DataTable, _
                                          ByRef dtOrderProductLinkField As DataTable, _
                                          ByRef dtPayDetailField As DataTable, _
                                          ByRef dtPayByVoucherField As DataTable, _
                                          ByRef dtOtherIncomeField As DataTable) As DataTable

        Dim sql As String

        ' Get the field of Order Detail, Pay Detail

        sql = "Show Fields From OrderDetailFront "
        dtOrderDetailField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From OrderProductSetLinkDetailFront "
        dtOrderProductLinkField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From PayDetailFront "
        dtPayDetailField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From PayByVoucherFront "
        dtPayByVoucherField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From OrderTransactionOtherIncomeDetailFront "
        dtOtherIncomeField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From OrderTransactionFront "
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Returns the column list of Products and fills the ByRef tables with the column lists of
    ''' ProductGroup and ProductDept.
    ''' </summary>
    Public Shared Function GetProductFieldData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByRef dtProductGroupField As DataTable, _
                                          ByRef dtProductDeptField As DataTable) As DataTable
        Dim sql As String

        sql = "Show Fields From ProductGroup "
        dtProductGroupField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From ProductDept "
        dtProductDeptField = dbUtil.List(sql, objCnn)

        sql = "Show Fields From Products "
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Uses the MySQL SHOW FIELDS ... WHERE form to test for a single column. Any returned row
    ''' means PromotionDiscount has SaleMode.
    ''' </summary>
    Public Shared Function IsPromotionHasSaleModeField(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As Boolean
        Dim sql As String

        sql = "Show Fields From PromotionDiscount Where Field = 'SaleMode' "
        Dim dt As DataTable = dbUtil.List(sql, objCnn)
        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Returns every ExchangeRate_Config row, or an empty table with no columns if the query fails.
    ''' </summary>
    Public Shared Function GetExchangeCurrencyConfig(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sql As String

        sql = "Select * From ExchangeRate_Config "
        Try
            Return dbUtil.List(sql, objCnn)
        Catch ex As Exception
            Return New DataTable
        End Try
    End Function


    ''' <summary>
    ''' Returns True only when the first matching ProgramPropertyValue row (ProgramTypeID 4,
    ''' PropertyID 10) has PropertyValue 1. A missing row or any other value gives False.
    ''' </summary>
    Public Shared Function IsCancelReceiptWhenCreateNewFullTax(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As Boolean
        Dim sql As String

        sql = "Select * From ProgramPropertyValue Where ProgramTypeID = 4 AND PropertyID = " & 10
        Dim dt As DataTable = dbUtil.List(sql, objCnn)

        If dt.Rows.Count = 0 Then
            Return False
        Else
            If dt.Rows(0)("PropertyValue") = 1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns active, non-deleted promotion price groups linked to the shop that have
    ''' BonusProductAmount above 0 and either AmountType 1 or 3, or TypeID 7.
    ''' </summary>
    Public Shared Function GetNPromotionForConvertToBonusProduct(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal shopID As Integer) As DataTable
        Dim sql As String

        sql = "Select pg.* From PromotionPriceGroup pg, PromotionShopLink ps Where pg.Deleted = 0 AND pg.PriceGroupID = ps.PriceGroupID AND " & _
        "ps.ShopID = " & shopID & " AND  (pg.AmountType IN (1,3)  OR pg.TypeID = 7) AND pg.BonusProductAmount > 0 AND " & _
        "pg.Activated = 1 "

        Return DBUtil.List(sql, objcnn)
    End Function

    ''' <summary>
    ''' Returns the staff member's LangID, using 2 when the staff row is missing or its LangID is 0.
    ''' Example: a staff member with LangID 3 gives 3, while an unknown staff ID gives 2.
    ''' ListAvailablePayment, by contrast, turns a 0 langID into 1.
    ''' </summary>
    Public Shared Function GetLangIDFromStaff(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal staffID As Integer) As Integer
        Dim sql As String
        Dim dt As DataTable
        Dim langID As Integer

        sql = "Select LangID From Staffs Where StaffID = " & staffID
        dt = DBUtil.List(sql, objcnn)

        If dt.Rows.Count = 0 Then
            langID = 0
        Else
            langID = dt.Rows(0)("LangID")
        End If

        If langID = 0 Then
            langID = 2
        End If

        Return langID
    End Function

    ''' <summary>
    ''' Returns False without touching promotions when PromotionPriceGroup lacks IsSCDExemptVAT,
    ''' because selecting on a missing column would make the query fail. Otherwise it returns True
    ''' when any active, non-deleted price group linked to the shop has a nonzero IsSCDExemptVAT.
    ''' </summary>
    Public Shared Function HasSCDExemptVATPromotion(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal shopID As Integer) As Boolean
        ' Check if IsSCDExemptVAT is exist
        If IsFieldNameExist(DBUtil, objcnn, "PromotionPriceGroup", "IsSCDExemptVAT") = False Then
            Return False
        End If

        Dim sql As String = "Select pg.* From PromotionPriceGroup pg, PromotionShopLink ps Where pg.PriceGroupID = ps.PriceGroupID AND " & _
        "ps.ShopID = " & shopID & " AND pg.Deleted = 0 AND pg.Activated = 1 AND  IsSCDExemptVAT <> 0 "

        Dim dt As DataTable = DBUtil.List(sql, objcnn)

        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns every Print_QRConfig row, or an empty table with no columns if the query fails.
    ''' </summary>
    Public Shared Function GetPrintQRConfig(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection) As DataTable
        Dim sql As String = "Select * From Print_QRConfig "
        Try
            Return DBUtil.List(sql, objcnn)
        Catch ex As Exception
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' Returns every PrepaidCardConfig row, or an empty table with no columns if the query fails.
    ''' </summary>
    Public Shared Function GetPrepaidConfig(ByVal DBUtil As CDBUtil, ByVal objcnn As MySqlConnection) As DataTable
        Dim sql As String = "Select * From PrepaidCardConfig "
        Try
            Return DBUtil.List(sql, objcnn)
        Catch ex As Exception
            Return New DataTable
        End Try
    End Function


End Class
