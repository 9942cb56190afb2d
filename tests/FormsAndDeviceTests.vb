Imports System.IO
Imports POSSerialPort

''' <summary>
''' Log files, payment images, printers, Windows Forms helpers, the cash drawer and the print
''' manager.
''' </summary>
Public Class FormsAndDeviceTests
    Implements IClassFixture(Of TestDatabase)

    ''' <summary>
    ''' One TestDatabase instance is shared by every test in this class through xUnit's class
    ''' fixture, so shop rows loaded by one test stay until another test reloads them.
    ''' </summary>
    Private ReadOnly db As TestDatabase
    ''' <summary>
    ''' The log folder sits beside the program's start-up path; tests here delete and recreate it,
    ''' so whether it exists depends on which tests ran before.
    ''' </summary>
    Private ReadOnly logFolder As String = Path.Combine(Application.StartupPath, "Log")

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>
    ''' The file name is the prefix, an underscore, today's day, month and year with no separators,
    ''' and ".txt"; File.ReadAllText throws when the file is missing, so that case fails the test.
    ''' </summary>
    Private Function TodaysLog(ByVal prefix As String) As String
        Return File.ReadAllText(Path.Combine(logFolder, prefix & "_" & Now.ToString("ddMMyyyy") & ".txt"))
    End Function

    <Fact>
    Public Sub LogsAreWrittenInTheLogFolderBesideTheProgram()
        ' The folder is removed first because the test expects WriteDataToLogFile to return False
        ' when there is no log folder, rather than create one.
        If Directory.Exists(logFolder) Then
            Directory.Delete(logFolder, True)
        End If
        Assert.False(clsUtilData.WriteDataToLogFile("header", "detail"))

        ' Once the folder exists, each writer returns True; the job order detail is a single
        ' space, and the end of that file is expected to be " : " with the header, a newline, 80
        ' dashes and a newline.
        Directory.CreateDirectory(logFolder)
        Assert.True(clsUtilData.WriteDataToLogFile("Front header", "Front detail"))
        Assert.True(clsUtilData.WriteJobOrderToLogFile("Job header", " "))
        ' The third argument is the log file prefix, which is why TodaysLog("Other") reads this
        ' entry.
        Assert.True(clsUtilData.WriteOtherDataToLogFile("Other header", "", "Other"))
        Assert.Contains("Front detail" & Environment.NewLine & "-----", TodaysLog("FrontModuleLog"))
        Assert.EndsWith(" : Job header" & Environment.NewLine & New String("-"c, 80) & Environment.NewLine, TodaysLog("JobOrderLog"))
        Assert.Contains("Other header", TodaysLog("Other"))
    End Sub

    <Fact>
    Public Sub PaymentImageNamesAreZeroPadded()
        ' The image names carry two-digit numbers, so GetPaymentImage(5) finds Payment_05.png only
        ' if it pads the number; 7 has no file and is expected to give Nothing.
        Dim imageFolder As String = Path.Combine(Application.StartupPath, "Resources", "Payment")
        Directory.CreateDirectory(imageFolder)
        Using picture As New Bitmap(3, 2)
            picture.Save(Path.Combine(imageFolder, "Payment_05.png"), Imaging.ImageFormat.Png)
            picture.Save(Path.Combine(imageFolder, "Payment_12.png"), Imaging.ImageFormat.Png)
        End Using
        ' A width of 3 matches the bitmap saved above, which shows the file itself was loaded.
        Assert.Equal(3, clsUtilData.GetPaymentImage(5).Width)
        Assert.NotNull(clsUtilData.GetPaymentImage(12))
        Assert.Null(clsUtilData.GetPaymentImage(7))
    End Sub

    <Fact>
    Public Sub DefaultPrinterIsTheSystemDefaultQueue()
        ' run.sh makes the queue "Receipt" the default printer.
        Assert.Equal("Receipt", clsUtilData.PrintDocumentDefaultPrinter(New System.Drawing.Printing.PrinterSettings))
    End Sub

    <Fact>
    Public Sub AmountTextBoxGroupsTheWholePartAndKeepsTheTypedDecimals()
        Using txtAmount As New TextBox
            ' The shared price format is given a known value before the one-argument call;
            ' "1234.5" becomes "1,234.5", grouping the whole part while keeping the one typed
            ' decimal, and the caret goes to 7, the end of that seven-character text.
            clsUtilData.StringFormat_Price = "#,##0.00"
            txtAmount.Text = "1234.5"
            clsUtilData.FormatTextBoxForInsertAmount(txtAmount)
            Assert.Equal("1,234.5", txtAmount.Text)
            Assert.Equal(7, txtAmount.SelectionStart)

            txtAmount.Text = "1234.6"
            ' When the format passed in has no decimals the value is rounded, so 1234.6 becomes
            ' 1,235.
            clsUtilData.FormatTextBoxForInsertAmount(txtAmount, "#,##0")
            Assert.Equal("1,235", txtAmount.Text)

            ' A leading point gains a zero in front; text that is not a number, such as "abc", is
            ' left as typed.
            txtAmount.Text = ".75"
            clsUtilData.FormatTextBoxForInsertAmount(txtAmount)
            Assert.Equal("0.75", txtAmount.Text)

            txtAmount.Text = "abc"
            clsUtilData.FormatTextBoxForInsertAmount(txtAmount)
            Assert.Equal("abc", txtAmount.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeDateComboBoxGetsItsThreeItems()
        ' An empty language table gives no translated text, so the combo box falls back to its
        ' built-in items: "-" and then the Thai default.
        POSLanguageFunction.dtPOSLanguage = New DataTable
        Using cboChangeDate As New ComboBox
            clsUtilData.SetTextInChangeDateComboBox(cboChangeDate)
            Assert.Equal(3, cboChangeDate.Items.Count)
            Assert.Equal("-", cboChangeDate.Items(0))
            Assert.Equal("เปลี่ยนวันที่", cboChangeDate.Items(1))

            ' After the example language file is loaded in language 1, the third item is expected
            ' in English and the count is still three, so a second call replaces the items instead
            ' of adding to them.
            POSLanguageFunction.SetLanguageXMLFile(TestDatabase.RepoPath("example"))
            POSLanguageFunction.POSLangID = 1
            clsUtilData.SetTextInChangeDateComboBox(cboChangeDate)
            Assert.Equal(3, cboChangeDate.Items.Count)
            Assert.Equal("No date", cboChangeDate.Items(2))
        End Using
    End Sub

    <Fact>
    Public Sub CashDrawerOpensThroughThePortTypeOrPortNumber()
        ' With the USB printer port type, the port number 101 is expected to reach HardwareOPOS,
        ' which records the last port it was given.
        Dim port As New POSPort With {.DrawerPortType = CommPortType.USBPrinterPort, .DrawerPort = 101}
        clsUtilData.POSPortProperty = port
        clsUtilData.OpenCashDrawer()
        Assert.Equal(101, FrontHardwareLib.HardwareOPOS.LastDrawerPort)

        ' The counters are shared and keep growing across tests, so the test compares with the
        ' value read just before the call.
        Dim digitalOpens As Integer = FrontHardwareLib.HardwareOPOS.DigitalOutputOpenCount
        clsUtilData.POSPortProperty.DrawerPortType = CommPortType.DigitalOutput
        clsUtilData.OpenCashDrawer()
        Assert.Equal(digitalOpens + 1, FrontHardwareLib.HardwareOPOS.DigitalOutputOpenCount)

        ' RS232 with port 10 goes to POSSerialDrawer, which records the whole port structure it
        ' was handed.
        clsUtilData.POSPortProperty.DrawerPortType = CommPortType.RS232
        clsUtilData.POSPortProperty.DrawerPort = 10
        clsUtilData.OpenCashDrawer()
        Assert.Equal(10, POSSerialDrawer.LastPortProperty.DrawerPort)

        ' Port 11 is expected not to open the serial drawer, so the open count stays unchanged.
        Dim serialOpens As Integer = POSSerialDrawer.OpenCount
        clsUtilData.POSPortProperty.DrawerPort = 11
        clsUtilData.OpenCashDrawer()
        Assert.Equal(serialOpens, POSSerialDrawer.OpenCount)

        ' With port 99 and OPOS printing off, the printer's drawer command is expected to go
        ' through RawPrinterHelper to the named receipt printer.
        clsUtilData.POSPortProperty.DrawerPort = 99
        clsUtilData.POSPortProperty.DrawerCommandFromPrinter = "27,112,0"
        clsUtilData.POSReceiptPrinter = New ReceiptPrinterDetail_Data With {.PrinterName = "Receipt"}
        clsUtilData.POSPrintReceiptFromOPOS = False
        clsUtilData.OpenCashDrawer()
        Assert.Equal("Receipt", RawPrinterHelper.LastPrinterName)
        Assert.Equal("27,112,0", RawPrinterHelper.LastDrawerCommand)

        ' With OPOS printing on, the drawer opens by its OPOS device name; the flag is set back to
        ' False at the end because it is shared with other tests.
        clsUtilData.POSPrintReceiptFromOPOS = True
        clsUtilData.OPOSDrawerName = "TM88Drawer"
        clsUtilData.OpenCashDrawer()
        Assert.Equal("TM88Drawer", POSOPOSPrintUtil.ReceiptPrintUtil.LastDrawerName)
        clsUtilData.POSPrintReceiptFromOPOS = False
    End Sub

    <Fact>
    Public Sub PrintManagerMessageGoesToTheServerOfProperty1091OrTheLocalOne()
        ' Today's job order log is deleted first so that DoesNotContain only sees lines written by
        ' this call.
        Directory.CreateDirectory(logFolder)
        File.Delete(Path.Combine(logFolder, "JobOrderLog_" & Now.ToString("ddMMyyyy") & ".txt"))
        db.LoadShop("INSERT INTO ProgramPropertyValue (ProgramTypeID, PropertyID, KeyID, PropertyValue, PropertyTextValue) VALUES (1, 1091, 1, 1, '127.0.0.1');")
        clsUtilData.SendMessageToPrintManager(db.DBUtil, db.Conn, 21, 3, 4, 8, 2, "")
        Assert.Equal("127.0.0.1", FrontCenterObjectLib.FrontObjLib.LastServerIPAddress)
        Assert.Equal(21, FrontCenterObjectLib.FrontObjLib.LastServerTransID)
        Assert.DoesNotContain("PrintManagerServer Error", TodaysLog("JobOrderLog"))

        ' An empty address fails IPAddress.TryParse, so the send returns False and its error is
        ' expected to appear in the job order log.
        db.LoadShop("INSERT INTO ProgramPropertyValue (ProgramTypeID, PropertyID, KeyID, PropertyValue, PropertyTextValue) VALUES (1, 1091, 1, 1, '');")
        clsUtilData.SendMessageToPrintManager(db.DBUtil, db.Conn, 23, 3, 4, 8, 2, "")
        Assert.Contains("SendMessageToPrintManager To PrintManagerServer Error", TodaysLog("JobOrderLog"))

        ' With no property 1091 row, the message is expected to go to the local front print
        ' manager, which records transaction 22.
        db.LoadShop()
        clsUtilData.SendMessageToPrintManager(db.DBUtil, db.Conn, 22, 3, 4, 8, 2, "")
        Assert.Equal(22, FrontCenterObjectLib.FrontObjLib.LastFrontTransID)
        Assert.Contains("SendMessageToFrontPrintManager", TodaysLog("JobOrderLog"))
    End Sub
End Class
