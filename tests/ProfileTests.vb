Imports System.IO

''' <summary>
''' The profile file, fonts from FrontConfigSetting, the OPOS printer and the receipt header
''' placeholders.
''' </summary>
Public Class ProfileTests
    Implements IClassFixture(Of TestDatabase)

    ''' <summary>
    ''' Shared database fixture that xUnit creates once and passes to every test of the class. The
    ''' clsUtilData values these tests read are static and shared as well, so each test sets up the
    ''' values it asserts on.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>
    ''' A GUID in "N" format gives 32 hex digits with no dashes, so each call names a new file in
    ''' the temp folder and no test reads a profile left by another. The file itself is not created
    ''' here.
    ''' </summary>
    Public Shared Function NewProfilePath() As String
        Return Path.Combine(Path.GetTempPath(), "frontutil_profile_" & Guid.NewGuid().ToString("N") & ".xml")
    End Function

    <Fact>
    Public Sub NewProfileGetsDefaultsUnderNamedSectionsAndASecondLoadReadsChanges()
        Dim profile As String = NewProfilePath()
        ' The profile does not exist yet, so this load has to write the defaults that the loop and
        ' the assertions below read back.
        clsUtilData.InitailProgramFrontVariable(profile)

        Dim xmlData As New AMS.Profile.Xml With {.Name = profile}
        For Each section As String In New String() {"DatabaseSetting", "FontSetting", "DisplayAndPortSetting", "ReceiptPrinterSetting", "JobOrderSetting"}
            Assert.True(xmlData.HasSection(section), section)
        Next
        ' Fonts are stored as "family, size" text. The next line shows that the parsed font keeps
        ' the family as its original name.
        Assert.Equal("BrowalliaUPC, 14pt", xmlData.GetValue("FontSetting", "ReceiptHeaderDetailFont", ""))
        Assert.Equal("BrowalliaUPC", clsUtilData.POSReceiptDetailFont.OriginalFontName)
        ' The table number and job order header fonts default to 16pt, not the 14pt of the detail
        ' font above.
        Assert.Equal(16.0F, clsUtilData.POSReceiptTableNoFont.SizeInPoints)
        Assert.Equal(16.0F, clsUtilData.POSJobOrderHeaderFont.SizeInPoints)
        Assert.Equal(62, clsUtilData.POSJobOrderPaperWidth)
        Assert.True(clsUtilData.POSDisplayChangeDialog)
        Assert.Equal(POSSerialPort.POSPort.DEFAULT_BAUDRATE, clsUtilData.POSPortProperty.PortBaudRate)
        Assert.Equal(POSSerialPort.CommPortType.RS232, clsUtilData.POSPortProperty.DrawerPortType)
        Assert.Equal(4, clsUtilData.POSHeaderLogoData.Length)
        ' By default receipts do not go through OPOS, and the printer name is "Receipt".
        Assert.False(clsUtilData.POSPrintReceiptFromOPOS)
        Assert.Equal("Receipt", clsUtilData.POSReceiptPrinter.PrinterName)
        Assert.Equal("C:\Program Files\pRoMiSe\pRoMiSeAdVision", clsUtilData.POSAdVisionFolderPath)

        ' A user edits the profile; drawer type 5 overrides the drawer port with 101.
        xmlData.SetValue("FontSetting", "ReceiptHeaderDetailFont", "Arial, 10pt")
        xmlData.SetValue("DisplayAndPortSetting", "DrawerPort", "3")
        xmlData.SetValue("DisplayAndPortSetting", "DrawerSerialPortType", "5")
        xmlData.SetValue("DisplayAndPortSetting", "PoleDisplayBaudRate", "4800")
        xmlData.SetValue("DatabaseSetting", "FrontModuleWriteLogFile", "1")
        xmlData.SetValue("JobOrderSetting", "JobOrderDetailFont", "Arial, 12pt")
        ' The price summary font is left empty. The 12pt asserted after the reload matches the job
        ' order detail font set on the line above.
        xmlData.SetValue("JobOrderSetting", "JobOrderPriceSummaryFont", "")
        ' The second load must read the edited values instead of keeping those of the first load;
        ' every assertion below depends on that.
        clsUtilData.InitailProgramFrontVariable(profile, False, True, True, False, True)
        Assert.Equal(10.0F, clsUtilData.POSReceiptDetailFont.SizeInPoints)
        ' Port type 5 becomes USBPrinterPort and the drawer port becomes 101, so the 3 written
        ' above does not survive.
        Assert.Equal(POSSerialPort.CommPortType.USBPrinterPort, clsUtilData.POSPortProperty.DrawerPortType)
        Assert.Equal(101, clsUtilData.POSPortProperty.DrawerPort)
        Assert.Equal(4800, clsUtilData.POSPortProperty.PortBaudRate)
        Assert.True(clsUtilData.POSSaveToLogFile)
        Assert.Equal(12.0F, clsUtilData.POSJobOrderPriceSummaryFont.SizeInPoints)
        ' The log flag is set back to 0 and the profile is passed to SetDataFromXMLVariable so
        ' that the static POSSaveToLogFile does not stay on for later tests.
        xmlData.SetValue("DatabaseSetting", "FrontModuleWriteLogFile", "0")
        clsUtilData.SetDataFromXMLVariable(profile)
    End Sub

    <Fact>
    Public Sub HeaderLogosOfSaleModesTwoToFourCopyModeOne()
        Dim profile As String = NewProfilePath()
        ' The loader needs a real image file, so a 4 by 4 PNG is written to the temp folder. The
        ' Using block disposes the in-memory bitmap once it is saved.
        Dim logo As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using picture As New Bitmap(4, 4)
            picture.Save(logo, Imaging.ImageFormat.Png)
        End Using
        Dim xmlData As New AMS.Profile.Xml With {.Name = profile}
        ' Only the mode-one logo and a nonexistent mode-three path are set. The assertions show
        ' which modes take a copy of mode one.
        xmlData.SetValue("ReceiptPrinterSetting", "ReceiptLogoPath", logo)
        xmlData.SetValue("ReceiptPrinterSetting", "ReceiptLogoPathSaleMode3", "/missing/logo.png")
        clsUtilData.SetReceiptPrinterVariableAndHeaderLogo(profile, False, True)

        ' Mode one keeps the full path and exposes the file name alone as HeaderLogoName.
        Assert.Equal(Path.GetFileName(logo), clsUtilData.GetHeaderLogoDataFromArrayList(1).HeaderLogoName)
        Assert.Equal(logo, clsUtilData.GetHeaderLogoDataFromArrayList(2).HeaderLogoPath)
        Assert.NotNull(clsUtilData.GetHeaderLogoDataFromArrayList(4).HeaderLogo)
        ' The missing file gives no image, and its path is cleared to "". Mode three does not fall
        ' back to the mode-one logo, while modes 2, 4 and 7 do.
        Assert.Null(clsUtilData.GetHeaderLogoDataFromArrayList(3).HeaderLogo)
        Assert.Equal("", clsUtilData.GetHeaderLogoDataFromArrayList(3).HeaderLogoPath)
        Assert.Equal(logo, clsUtilData.GetHeaderLogoDataFromArrayList(7).HeaderLogoPath)
        ' The image loaded for mode one is disposed at the end of the test.
        clsUtilData.GetHeaderLogoDataFromArrayList(1).HeaderLogo.Dispose()
    End Sub

    <Fact>
    Public Sub FontsComeFromFrontConfigSettingAndMissingEntriesAreInserted()
        Dim profile As String = NewProfilePath()
        ' The table gets four font rows. ReceiptTimeInOutFont, ReceiptTimeInOutAtFooterFont and
        ' ReceiptNextNoLine are left out so the test can see how missing entries are filled.
        db.Exec("DELETE FROM FrontConfigSetting;
            INSERT INTO FrontConfigSetting (SectionName, EntryName, Value) VALUES
              ('FontSetting', 'ReceiptFirstLineHeaderFont', 'Arial, 20pt'), ('FontSetting', 'ReceiptProductAndPaymentFont', 'Arial, 11pt'),
              ('FontSetting', 'ReceiptCashChangeFont', 'Arial, 9pt'), ('JobOrderSetting', 'JobOrderHeaderFont', 'Arial, 18pt');")
        clsUtilData.InitailProgramFrontVariable(db.DBUtil, db.Conn, profile, False, True, False, False, True)

        Assert.Equal(20.0F, clsUtilData.POSReceiptFirstLineHeaderFont.SizeInPoints)
        Assert.Equal(9.0F, clsUtilData.POSReceiptCashChangeFont.SizeInPoints)
        ' No row exists for this font, yet it comes out at 11pt, the size of the
        ' ReceiptProductAndPaymentFont row. The footer variant below gets 16pt and the line
        ' spacing gets 0.75.
        Assert.Equal(11.0F, clsUtilData.POSReceiptTimeInOutFont.SizeInPoints)
        Assert.Equal(16.0F, clsUtilData.POSReceiptTimeInOutAtFooterFont.SizeInPoints)
        Assert.Equal(0.75F, clsUtilData.POSReceiptNextNoLine)
        Assert.Equal(18.0F, clsUtilData.POSJobOrderHeaderFont.SizeInPoints)
        ' No JobOrderPriceSummaryFont row exists either, and it comes out at 14pt.
        Assert.Equal(14.0F, clsUtilData.POSJobOrderPriceSummaryFont.SizeInPoints)
        ' The load writes the three missing FontSetting entries into FrontConfigSetting, so
        ' exactly three rows match afterwards.
        Assert.Equal(3L, db.Scalar("Select Count(*) From FrontConfigSetting Where SectionName = 'FontSetting' AND EntryName IN " & _
                                   "('ReceiptTimeInOutFont', 'ReceiptTimeInOutAtFooterFont', 'ReceiptNextNoLine')"))

        ' No rows for the section: the fonts come from the profile.
        db.Exec("DELETE FROM FrontConfigSetting;")
        clsUtilData.InitailProgramFrontVariable(db.DBUtil, db.Conn, profile, False, True, False, False, True)
        ' With the table empty, the 20pt row no longer applies. The 14pt comes from the profile,
        ' and the load has given the profile a FontSetting section.
        Assert.Equal(14.0F, clsUtilData.POSReceiptFirstLineHeaderFont.SizeInPoints)
        Assert.True(New AMS.Profile.Xml With {.Name = profile}.HasSection("FontSetting"))
    End Sub

    <Fact>
    Public Sub OPOSPrinterIsOpenedPrintsAndIsReleased()
        Dim profile As String = NewProfilePath()
        Dim xmlData As New AMS.Profile.Xml With {.Name = profile}
        ' Printer type 2 with a device name selects OPOS. The name also gives the drawer name,
        ' with "Drawer" appended.
        xmlData.SetValue("ReceiptPrinterSetting", "ReceiptPrinterType", "2")
        xmlData.SetValue("ReceiptPrinterSetting", "ReceiptPrinterName", "TM88")
        clsUtilData.InitailProgramFrontVariable(profile)

        ' The printer object is kept in a local so it can still be checked after clsUtilData
        ' releases it.
        Dim printer As COPTRLib.OPOSPOSPrinterClass = clsUtilData.OPOSReceiptPrinter
        Assert.True(clsUtilData.POSPrintReceiptFromOPOS)
        Assert.Equal("TM88", printer.DeviceName)
        Assert.Equal("TM88Drawer", clsUtilData.OPOSDrawerName)
        clsUtilData.TestOPOSPrint("Test print")
        ' PrintedText records what reached the device.
        Assert.Contains("Test print", printer.PrintedText)

        clsUtilData.ReleaseOPOSPrinter()
        Assert.False(printer.Opened)
        ' Once the printer is released, TestOPOSPrint no longer reaches the old printer object.
        clsUtilData.TestOPOSPrint("After release")
        Assert.DoesNotContain("After release", printer.PrintedText)
        ' Reinitialising hands back the same object that was released rather than a new one, as
        ' the next two assertions show.
        clsUtilData.InitialOPOSReceiptPrinter(profile)
        Assert.Same(printer, POSOPOSPrintUtil.ReceiptPrintUtil.ReleasedPrinter)
        Assert.True(clsUtilData.OPOSReceiptPrinter.Opened)

        ' A link with the feature flag on gives the exit routine something to log out. It is
        ' cleared again afterwards so later tests do not see it.
        clsUtilData.POSLink2OtherSystem = New POSLinkToOtherSystem.POSLinkToOtherSystem With {.HasiNetLogaFeature = True}
        clsUtilData.ReleaseAllResourceWhenExitProgram()
        Assert.False(clsUtilData.OPOSReceiptPrinter.Opened)
        Assert.True(clsUtilData.POSLink2OtherSystem.LoggedOut)
        clsUtilData.POSLink2OtherSystem = Nothing

        ' Without a device name the OPOS printer does not open.
        xmlData.SetValue("ReceiptPrinterSetting", "ReceiptPrinterName", "")
        clsUtilData.InitailProgramFrontVariable(profile)
        Assert.False(clsUtilData.POSPrintReceiptFromOPOS)
    End Sub

    <Fact>
    Public Sub FontSectionWithMissingEntriesGivesTheDefaultFont()
        Dim profile As String = NewProfilePath()
        Dim xmlData As New AMS.Profile.Xml With {.Name = profile}
        xmlData.SetValue("FontSetting", "ReceiptFirstLineHeaderFont", "Arial, 20pt")
        ' Both values are cleared first, so the assertions show that this load rebuilds them
        ' rather than keeping those of an earlier test.
        clsUtilData.POSReceiptPrinter = Nothing
        clsUtilData.POSJobOrderHeaderFont = Nothing
        clsUtilData.InitailProgramFrontVariable(profile)
        Assert.Equal(20.0F, clsUtilData.POSReceiptFirstLineHeaderFont.SizeInPoints)
        ' The FontSetting section exists but lacks this entry, so the font is
        ' SystemFonts.DefaultFont instead of the profile defaults seen in the first test.
        Assert.Equal(SystemFonts.DefaultFont, clsUtilData.POSReceiptCashChangeFont)
        Assert.Equal(SystemFonts.DefaultFont, clsUtilData.POSReceiptTimeInOutFont)
        Assert.Equal(SystemFonts.DefaultFont, clsUtilData.POSReceiptTimeInOutAtFooterFont)
        ' Sections missing from the profile altogether still get their defaults: here the receipt
        ' printer and the 16pt job order header.
        Assert.Equal("Receipt", clsUtilData.POSReceiptPrinter.PrinterName)
        Assert.Equal(16.0F, clsUtilData.POSJobOrderHeaderFont.SizeInPoints)
    End Sub

    <Fact>
    Public Sub ReceiptHeaderReplacesBothPlaceholdersAndKeepsTheTextAfterThem()
        db.LoadShop()
        ' #POS_SHOP# is replaced by the shop name and #POS_NUM# by the computer's registration
        ' number. The text around and after each placeholder is kept.
        Assert.Equal("Shop Main Street, POS REG-3.", _
            clsUtilData.RetrieveReceiptHeaderOrFooterString(db.DBUtil, db.Conn, "Shop #POS_SHOP#, POS #POS_NUM#.", clsUtilData.POSComputerProperty))
        ' With a null registration number, the placeholder is replaced by nothing, which leaves
        ' the two spaces around it in "POS  no".
        clsUtilData.POSComputerProperty("RegistrationNumber") = DBNull.Value
        Assert.Equal("POS  no", clsUtilData.RetrieveReceiptHeaderOrFooterString(db.DBUtil, db.Conn, "POS #POS_NUM# no", clsUtilData.POSComputerProperty))
    End Sub
End Class
