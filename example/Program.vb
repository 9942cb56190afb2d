Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports FrontUtil

''' <summary>
''' The front program's part, in short: it loads FrontUtil's start-up state for shop 1, computer 1
''' and staff 1 from the database named by the connection string in its argument, and prints what
''' was loaded.
''' </summary>
Module Program

    ''' <summary>
    ''' args(0) must hold a MySQL connection string. With no argument, the array access throws
    ''' before any connection is made.
    ''' </summary>
    Sub Main(ByVal args() As String)
        ' The language file and FrontProfile.xml are both looked for in the program's own base
        ' folder, not the current working directory.
        Dim programFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' CDBUtil has no fields, so this one instance serves every query below.
        Dim dbUtil As New CDBUtil

        ' End Using closes the connection even when one of the calls inside throws.
        Using conn As New MySqlConnection(args(0))
            conn.Open()
            POSLanguageFunction.POSLangID = 1
            POSLanguageFunction.SetLanguageXMLFile(programFolder)
            ' This must run on the open connection before the lines below, because each of them
            ' prints shared clsUtilData state that this call fills.
            clsUtilData.SetAllVariableForWebService(IO.Path.Combine(programFolder, "FrontProfile.xml"), dbUtil, conn, 1, 1, 1)

            Console.WriteLine("Shop:              " & clsUtilData.POSShopProperty("ProductLevelName"))
            Console.WriteLine("Staff:             " & clsUtilData.POSStaffData.szStaffFullName)
            Console.WriteLine("Pay types:")
            For Each payType As DataRow In clsUtilData.dtPOSPayType.Rows
                ' A PayTypeID of -1 is printed as a bracketed heading. Every other row is indented
                ' and shows its ID.
                If payType("PayTypeID") = -1 Then
                    Console.WriteLine("  [" & payType("DisplayName") & "]")
                Else
                    Console.WriteLine("    " & payType("PayTypeID") & " " & payType("DisplayName"))
                End If
            Next
            Console.WriteLine("Discount priority: " & String.Join(", ", clsUtilData.CalculateDiscountPriority))
            ' Formats the sample value 1234.5 with the loaded price format, so the format string's
            ' effect can be seen.
            Console.WriteLine("Price format:      " & clsUtilData.StringFormat_Price & " (" & Format(1234.5, clsUtilData.StringFormat_Price) & ")")
            Console.WriteLine("Culture:           " & clsUtilData.CurrentCultureString)
            Console.WriteLine("Text 4/1:          " & POSLanguageFunction.GetLanguageText(4, 1, "(no text)"))
            ' Passes a template with two #...# tokens together with the loaded computer property.
            Console.WriteLine("Receipt header:    " & clsUtilData.RetrieveReceiptHeaderOrFooterString(dbUtil, conn, _
                              "#POS_SHOP# - POS #POS_NUM#", clsUtilData.POSComputerProperty))
        End Using
    End Sub

End Module
