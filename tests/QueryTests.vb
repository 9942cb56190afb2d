Imports System.IO
Imports pRoMiSeProgramProperty

''' <summary>
''' The loaders and queries that read single tables: tablet language and job-order fonts, session
''' date, reader settings, payments, customers, table numbers and deposit cash; the daily cleanup of
''' front orders.
''' </summary>
Public Class QueryTests
    Implements IClassFixture(Of TestDatabase)

    ''' <summary>
    ''' Shared database fixture that xUnit passes to every test of the class.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>
    ''' Most tests compare the ErrorLog count before and after a call, since other tests may already
    ''' have logged rows. The table-name test instead clears the log and checks the total.
    ''' </summary>
    Private Function ErrorCount() As Long
        Return db.Scalar("Select Count(*) From ErrorLog")
    End Function

    <Fact>
    Public Sub TabletLanguageFolderSetsLanguageOneAndAMissingFolderIsLogged()
        Dim folder As String = LanguageTests.WriteLanguageFile()
        ' Property 9 of program type 2 holds the tablet language folder in PropertyTextValue. The
        ' load reads the language file written to that folder.
        db.Exec("DELETE FROM ProgramPropertyValue; INSERT INTO ProgramPropertyValue (ProgramTypeID, PropertyID, KeyID, PropertyValue, PropertyTextValue) " & _
                "VALUES (2, 9, 1, 0, '" & folder & "');")
        ' The language ID is set to 2 first, so the change to 1 proves the folder was read.
        POSLanguageFunction.POSLangID = 2
        POSLanguageFunction.SetLanguageXMLFileFromTabletWebService(db.DBUtil, db.Conn)
        Assert.Equal(1, POSLanguageFunction.POSLangID)
        Assert.Equal("Printer not found", POSLanguageFunction.GetLanguageText(4, 1, "default"))

        Dim errorsBefore As Long = ErrorCount()
        ' The row now points to a subfolder that does not exist.
        db.Exec("UPDATE ProgramPropertyValue SET PropertyTextValue = '" & Path.Combine(folder, "missing") & "';")
        POSLanguageFunction.POSLangID = 2
        POSLanguageFunction.SetLanguageXMLFileFromTabletWebService(db.DBUtil, db.Conn)
        ' On failure, the language ID stays at 2, the lookup returns the default passed in, and
        ' exactly one error row is written.
        Assert.Equal(2, POSLanguageFunction.POSLangID)
        Assert.Equal("default", POSLanguageFunction.GetLanguageText(4, 1, "default"))
        Assert.Equal(errorsBefore + 1, ErrorCount())
    End Sub

    <Fact>
    Public Sub JobOrderFontsComeFromTheTabletResourceFile()
        ' The resource file pRoMiSeFrontRes.xml in this folder holds only the job order header and
        ' detail fonts.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "frontutil_tablet_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim resource As New AMS.Profile.Xml With {.Name = Path.Combine(folder, "pRoMiSeFrontRes.xml")}
        resource.SetValue("JobOrderSetting", "JobOrderHeaderFont", "Arial, 22pt")
        resource.SetValue("JobOrderSetting", "JobOrderDetailFont", "Arial, 13pt")
        ' Loading job order settings from a fresh profile puts the header font at its 16pt
        ' default, so earlier tests do not decide the first assertion.
        clsUtilData.SetJobOrderPropertyVariable(ProfileTests.NewProfilePath())

        db.Exec("DELETE FROM ProgramPropertyValue;")
        ' With no ProgramPropertyValue row, there is no resource folder, and the 16pt font stays
        ' as it was.
        clsUtilData.SetJobOrderFontVariableFromWebService(db.DBUtil, db.Conn)
        Assert.Equal(16.0F, clsUtilData.POSJobOrderHeaderFont.SizeInPoints)

        db.Exec("INSERT INTO ProgramPropertyValue (ProgramTypeID, PropertyID, KeyID, PropertyValue, PropertyTextValue) VALUES (2, 9, 1, 0, '" & folder & "');")
        Dim errorsBefore As Long = ErrorCount()
        clsUtilData.SetJobOrderFontVariableFromWebService(db.DBUtil, db.Conn)
        Assert.Equal(22.0F, clsUtilData.POSJobOrderHeaderFont.SizeInPoints)
        ' The file has no customer summary entry, yet it comes out at 13pt, the size of the detail
        ' font in the file.
        Assert.Equal(13.0F, clsUtilData.POSJobOrderCustomerSummaryFont.SizeInPoints)
        Assert.Equal(errorsBefore + 2, ErrorCount())
    End Sub

    <Fact>
    Public Sub SessionDateIsTheOpenSessionThenTheLastEndedThenToday()
        ' Level 11 has two ended sessions and level 12 has an open one. The open row of another
        ' level must not be taken.
        db.Exec("DELETE FROM SessionEndDayDetail;
            INSERT INTO SessionEndDayDetail (ProductLevelID, IsEndDay, SessionDate) VALUES (11, 1, '2026-01-02'), (11, 1, '2026-01-03'), (12, 0, '2026-01-09');")
        clsUtilData.SetCurrentSessionDate(db.DBUtil, db.Conn, 11)
        ' With no open session for level 11, the date is the later of its two ended sessions.
        Assert.Equal(New Date(2026, 1, 3), clsUtilData.POSCurrentDate)
        ' An open session is added for level 11 with a date earlier than both ended ones. It is
        ' chosen anyway, so an open session wins over date order.
        db.Exec("INSERT INTO SessionEndDayDetail (ProductLevelID, IsEndDay, SessionDate) VALUES (11, 0, '2026-01-01');")
        clsUtilData.SetCurrentSessionDate(db.DBUtil, db.Conn, 11)
        Assert.Equal(New Date(2026, 1, 1), clsUtilData.POSCurrentDate)
        ' Level 13 has no rows, so the date falls back to today's date without time.
        clsUtilData.SetCurrentSessionDate(db.DBUtil, db.Conn, 13)
        Assert.Equal(Now.Date, clsUtilData.POSCurrentDate)
    End Sub

    <Fact>
    Public Sub ReaderSettingsComeFromTheirTablesOrDefaults()
        db.Exec("DELETE FROM MagneticCardReaderSetting; DELETE FROM MaterialBarCodeReadingSetting; DELETE FROM TextUserNameBarCodeReadingSetting;")
        clsUtilData.SetMagneticReaderProperty(db.DBUtil, db.Conn)
        ' With empty tables, the magnetic reader gets reading type 1 and an empty track delimiter,
        ' and the barcode setting has no row.
        Assert.Equal(1, clsUtilData.POSMagneticReaderProperty.MagneticReadingType)
        Assert.Equal("", clsUtilData.POSMagneticReaderProperty.TrackDelimiterCharacter)
        clsUtilData.SetBarCodeReadingSettingProperty(db.DBUtil, db.Conn)
        Assert.Null(clsUtilData.POSBarcodeReadingSetting.SettingRow)

        ' The "() VALUES ()" inserts add rows made only of column defaults, which is enough for a
        ' setting row to exist.
        db.Exec("INSERT INTO MagneticCardReaderSetting (TrackDelimiterCharacter, EndDataDelimiter, DataTrackNo, MagneticReadingType, StartDataPosition, EndDataPosition, PositionFromBack)
              VALUES ('^', NULL, 2, 3, 4, 9, 1);
            INSERT INTO MaterialBarCodeReadingSetting () VALUES (); INSERT INTO TextUserNameBarCodeReadingSetting () VALUES ();")
        clsUtilData.SetBarCodeReadingSettingProperty(db.DBUtil, db.Conn)
        clsUtilData.SetStaffTextBarCodeReadingSettingProperty(db.DBUtil, db.Conn)
        ' SetMagneticReaderProperty is not called again, yet the new row is seen, so one of the
        ' two calls above also reloads the magnetic reader setting.
        Assert.Equal("^", clsUtilData.POSMagneticReaderProperty.TrackDelimiterCharacter)
        ' The NULL EndDataDelimiter reaches the property as "".
        Assert.Equal("", clsUtilData.POSMagneticReaderProperty.EndDataDelimiter)
        Assert.Equal(9, clsUtilData.POSMagneticReaderProperty.EndDataPosition)
        Assert.NotNull(clsUtilData.POSBarcodeReadingSetting.SettingRow)
        Assert.NotNull(clsUtilData.POSStaffBarCodeReaderSetting.SettingRow)
    End Sub

    <Fact>
    Public Sub PaymentDetailsByIdIncludeDeletedAndByCodeDoNot()
        ' Pay type 9 is marked deleted.
        db.Exec("DELETE FROM PayType; INSERT INTO PayType (TypeID, PayTypeCode, DisplayName, Deleted) VALUES (1, 'CASH', 'Cash', 0), (9, 'OLD', 'Old', 1);")
        ' The ID list " 1, 09" is read as the numbers 1 and 9 despite the spaces and the leading
        ' zero. The deleted pay type 9 is returned along with pay type 1.
        Assert.Equal(2, clsUtilData.ListSpecificPaymentDataTable(db.DBUtil, db.Conn, " 1, 09").Rows.Count)
        ' An empty item between commas cannot be parsed, and it throws FormatException instead of
        ' being skipped.
        Assert.Throws(Of FormatException)(Function() clsUtilData.ListSpecificPaymentDataTable(db.DBUtil, db.Conn, "1,,2"))
        Assert.Equal("Cash", clsUtilData.GetPaymentDataTableFromPayTypeCode(db.DBUtil, db.Conn, "CASH").Rows(0)("DisplayName"))
        ' Lookup by code leaves out deleted pay types, so "OLD" finds no row.
        Assert.Equal(0, clsUtilData.GetPaymentDataTableFromPayTypeCode(db.DBUtil, db.Conn, "OLD").Rows.Count)
    End Sub

    <Fact>
    Public Sub CustomerComesFromTheOtherTableAndFromTheMember()
        ' Transaction 7 exists only in OrderTransaction and transaction 8 only in
        ' OrderTransactionFront. Transaction 8 points at member 5, whose group name is NULL.
        db.Exec("DELETE FROM OrderTransactionFront; DELETE FROM OrderTransaction; DELETE FROM Members; DELETE FROM MemberGroup;
            INSERT INTO OrderTransaction (TransactionID, ComputerID, TransactionName, QueueName, MemberDiscountID) VALUES (7, 3, 'John Paul Smith', 'Q1', 0);
            INSERT INTO OrderTransactionFront (TransactionID, ComputerID, TransactionName, QueueName, MemberDiscountID) VALUES (8, 3, '', NULL, 5);
            INSERT INTO Members (MemberID, MemberCode, MemberGroupID, MemberFirstName, MemberLastName) VALUES (5, 'M5', 2, 'Jane', 'Doe');
            INSERT INTO MemberGroup (MemberGroupID, MemberGroupName) VALUES (2, NULL);")
        Dim customer As Data_CustomerDetail = clsUtilData.SetCustomerDetailData(db.DBUtil, db.Conn, 7, 3, True)
        ' A transaction name without a member is split at the first space: the first word is the
        ' first name, and all that follows is the last name.
        Assert.Equal("John", customer.szCustomerFirstName)
        Assert.Equal("Paul Smith", customer.szCustomerLastName)
        Assert.Equal("Q1", customer.szQueueName)

        customer = clsUtilData.SetCustomerDetailData(db.DBUtil, db.Conn, 8, 3, True)
        ' The member named by MemberDiscountID gives the name and code. The NULL group name and
        ' the NULL queue name both become "".
        Assert.Equal("Jane Doe", customer.szCustomerFullName)
        Assert.Equal("M5", customer.szMemberCode)
        Assert.Equal("", customer.szMemberGroupName)
        Assert.Equal("", customer.szQueueName)
        ' A transaction in neither table gives an empty customer name rather than an error.
        Assert.Equal("", clsUtilData.SetCustomerDetailData(db.DBUtil, db.Conn, 9, 3, True).szCustomerFullName)
    End Sub

    <Fact>
    Public Sub TableNoForReceiptDependsOnHowManyTablesTheTransactionHas()
        ' Transaction 1 has one table, 2 has three and 3 has four. Transaction 4 has none but does
        ' have a TableID in OrderTransaction. The ErrorLog is emptied so the total can be checked
        ' later.
        db.Exec("DELETE FROM TableNo; DELETE FROM TransactionTables; DELETE FROM OrderTransactionFront; DELETE FROM OrderTransaction; DELETE FROM ErrorLog;
            INSERT INTO TableNo (TableID, TableName) VALUES (1, 'T1'), (2, 'T2'), (3, 'T3'), (4, 'T4'), (5, 'T5');
            INSERT INTO TransactionTables (TransactionID, ComputerID, TableID) VALUES (1, 3, 1), (2, 3, 1), (2, 3, 2), (2, 3, 3),
              (3, 3, 1), (3, 3, 2), (3, 3, 3), (3, 3, 4);
            INSERT INTO OrderTransaction (TransactionID, ComputerID, TableID) VALUES (4, 3, 5);")
        db.LoadShop()
        Dim trans As New Data_TransactionDetail With {.ComputerID = 3, .TableID = 3}
        trans.TransactionID = 1
        Assert.Equal("T1", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, trans))
        trans.TransactionID = 2
        ' Three tables are listed by name, joined with ", ".
        Assert.Equal("T1, T2, T3", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, trans))
        trans.TransactionID = 3
        ' With four tables, the list is not used; the result is the name of the detail's own
        ' TableID, 3.
        Assert.Equal("T3", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, trans))
        trans.TableID = 9
        ' TableID 9 has no TableNo row, and the result is T1, the first of the transaction's
        ' tables.
        Assert.Equal("T1", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, trans))

        ' A front-table miss is logged, then the other table's name is used, then the TableID's.
        trans.TransactionID = 4
        Assert.Equal("T5", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, trans))
        trans.TransactionID = 5
        trans.TableID = 2
        ' Transaction 5 is in no table, so the name comes from the detail's TableID 2.
        Assert.Equal("T2", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, trans))
        ' Three error rows have been written since the log was emptied.
        Assert.Equal(3L, ErrorCount())

        ' Status 15 with the split fields marks a transaction split from transaction 3, whose
        ' tables are T1 to T4.
        Dim split As New Data_TransactionDetail With {.TransactionID = 6, .ComputerID = 3, .TableID = 1, .TransactionStatus = 15, _
                                                      .SplitFromTransactionID = 3, .SplitFromComputerID = 3, .SplitNo = 2}
        ' LoadShop runs again with property 1039 set to 1 before the split is formatted.
        db.LoadShop("INSERT INTO ProgramPropertyValue (ProgramTypeID, PropertyID, KeyID, PropertyValue) VALUES (1, 1039, 1, 1);")
        ' The parent's first and last tables are joined by "-", followed by " # " and the split
        ' number.
        Assert.Equal("T1-T4 # 2", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, split))
        ' With no TableID set, the four-table transaction gives an empty string.
        Assert.Equal("", clsUtilData.GetTableNoForPrintReceipt(db.DBUtil, db.Conn, New Data_TransactionDetail With {.TransactionID = 3, .ComputerID = 3}))
    End Sub

    <Fact>
    Public Sub DepositCashSubtractsDepositsFromTheCashOfTheSessionOrDay()
        db.LoadShop()
        ' Sale dates use the session date that LoadShop set, in the "yyyy-MM-dd" form the inserts
        ' need.
        Dim saleDate As String = clsUtilData.POSCurrentDate.ToString("yyyy-MM-dd")
        ' Session 4 has 1500 in pay type 1 and a cash-out of 300 of type 5. Session 5 has 100 in
        ' pay type 1 and 50 in pay type 2.
        db.Exec("DELETE FROM OrderTransaction; DELETE FROM PayDetail; DELETE FROM CashOutOrderTransaction; DELETE FROM CashOutOrderDetail;
            INSERT INTO OrderTransaction (TransactionID, ComputerID, SaleDate, ShopID, CloseComputerID, TransactionStatusID, SessionID)
              VALUES (1, 3, '" & saleDate & "', 11, 3, 2, 4), (2, 3, '" & saleDate & "', 11, 3, 2, 5);
            INSERT INTO PayDetail (TransactionID, ComputerID, Amount, PayTypeID) VALUES (1, 3, 1500, 1), (2, 3, 100, 1), (2, 3, 50, 2);
            INSERT INTO CashOutOrderTransaction (TransactionID, ComputerID, CashOutDate, ShopID, TransactionStatusID, SessionID)
              VALUES (1, 3, '" & saleDate & "', 11, 2, 4);
            INSERT INTO CashOutOrderDetail (TransactionID, ComputerID, CashOutPrice, CashOutType) VALUES (1, 3, 300, 5);")
        clsUtilData.POSCurrentSessionID = 4
        clsUtilData.POSDepositCashSetting.HasDepositCashFeature = True
        clsUtilData.POSDepositCashSetting.CalculateOnlyInCurrentSession = True
        clsUtilData.RefreshCurrentDepositCashAmount(db.DBUtil, db.Conn)
        ' In session 4 only, deposits are 300 and cash sales are 1500 − 300 = 1200.
        Assert.Equal(300D, clsUtilData.POSDepositCashSetting.CurrentDepositAmount)
        Assert.Equal(1200D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)

        clsUtilData.POSDepositCashSetting.CalculateOnlyInCurrentSession = False
        clsUtilData.RefreshCurrentDepositCashAmount(db.DBUtil, db.Conn)
        ' Over the whole day, pay type 1 gives 1500 + 100 = 1600 and the 50 of pay type 2 is left
        ' out, so 1600 − 300 = 1300.
        Assert.Equal(1300D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)

        clsUtilData.POSDepositCashSetting.HasDepositCashFeature = False
        clsUtilData.RefreshCurrentDepositCashAmount(db.DBUtil, db.Conn)
        ' With the feature off, both amounts are reset to 0 rather than keeping the last results.
        Assert.Equal(0D, clsUtilData.POSDepositCashSetting.CurrentDepositAmount)
        Assert.Equal(0D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)
    End Sub

    <Fact>
    Public Sub DailyCleanupRemovesHeldOrdersWithTheirPaymentRows()
        ' Transaction 1 has status 9 and transaction 2 has status 1. Both payment rows share
        ' PayDetailID 1, so the delete has to go by TransactionID.
        db.Exec("DELETE FROM OrderTransactionFront; DELETE FROM PayDetailFront;
            INSERT INTO OrderTransactionFront (TransactionID, ComputerID, TransactionStatusID, SaleDate) VALUES (1, 3, 9, '2026-12-02'), (2, 3, 1, '2026-12-02');
            INSERT INTO PayDetailFront (PayDetailID, TransactionID, ComputerID) VALUES (1, 1, 3), (1, 2, 3);")
        ' The same date is passed for both date arguments.
        FrontUtilMySQL.DeleteHoldTransactionAndYesterdayTransaction(db.DBUtil, db.Conn, #12/2/2026#, #12/2/2026#)
        Assert.Equal(1L, db.Scalar("Select Count(*) From OrderTransactionFront Where TransactionID = 2"))
        Assert.Equal(1L, db.Scalar("Select Count(*) From PayDetailFront Where TransactionID = 2"))
        ' The status 9 order loses its payment row, while the other order and its payment row
        ' stay.
        Assert.Equal(0L, db.Scalar("Select Count(*) From PayDetailFront Where TransactionID = 1"))
    End Sub
End Class
