' Loads a table of translated interface text from an XML resource file into shared state and looks
' up strings by form ID and text ID. Callers always get text: any missing table, row, column or
' value falls back to the caller's default. The loaders replace the shared table on each call. The
' tablet loader also switches which language column is read. GetLanguageText returns only defaults
' until a loader has filled the table.
Imports System.IO
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports POSDBSQLFront

Public Class POSLanguageFunction

    ''' <summary>
    ''' The public numeric identifiers below run from 1 to 80 with no gaps or repeats, so any new
    ''' entry should take the next free value.
    ''' </summary>
    Public Const LANG_MANAGEMANAGETRANSACTION_MAINANDTRANSACTIONMODULE As Integer = 1
    Public Const LANG_MANAGEMANAGETRANSACTION_MOVEORDER As Integer = 2
    Public Const LANG_MANAGEMANAGETRANSACTION_NOCOPY As Integer = 3

    Public Const LANG_FRONTUTIL As Integer = 4

    Public Const LANG_MANAGEORDER_MAINMODULE = 5
    Public Const LANG_MANAGEORDER_ADDFLEXIBLE = 6
    Public Const LANG_MANAGEORDER_ADDOTHERPRODUCT = 7
    Public Const LANG_MANAGEORDER_ADDPRODUCTAMOUNTSIZE = 8
    Public Const LANG_MANAGEORDER_REPRINTORDER = 9
    Public Const LANG_MANAGEORDER_CALCULATEDISCOUNT As Integer = 10
    Public Const LANG_MANAGEORDER_BONUSPRODUCT = 11
    Public Const LANG_MANAGEORDER_COUPONVOUCHERDISCOUNT = 12
    Public Const LANG_MANAGEORDER_FASTDISCOUNT As Integer = 13
    Public Const LANG_MANAGEORDER_MANAGEDISCOUNT As Integer = 14
    Public Const LANG_MANAGEORDER_MEMBERSTAFFDISCOUNT As Integer = 15
    Public Const LANG_MANAGEORDER_OTHERDISCOUNT As Integer = 16
    Public Const LANG_PAYMENT_MAINMODULE = 17
    Public Const LANG_PAYMENT_PAYMENT = 18
    Public Const LANG_PAYMENT_GROUPOFPAYMENT = 19
    Public Const LANG_PAYMENT_PAYBYCREDITCARD = 20
    Public Const LANG_PAYMENT_PAYBYCMANDOTHERPAYMENT = 21
    Public Const LANG_REPRINTVOID_MAINMODULE As Integer = 22
    Public Const LANG_REPRINTVOID_DISPLAYCOMPLETETRANSACTION As Integer = 23
    Public Const LANG_PRINTRECEIPT As Integer = 24
    Public Const LANG_PRINTJOBORDER As Integer = 25
    Public Const LANG_PRINTJOBORDER_FORM As Integer = 26
    Public Const LANG_SESSION_MAIN As Integer = 27
    Public Const LANG_SESSION_DISPLAYALLSESSION As Integer = 28
    Public Const LANG_SESSION_DISPLAYCOMPLETESESSION As Integer = 29
    Public Const LANG_SESSION_DISPLAYCURRENTSALE As Integer = 30
    Public Const LANG_SESSION_INSERTSESSIONAMOUNTANDCOPY As Integer = 31
    Public Const LANG_CASHINOUT_MAINANDPRINTRECEIPT As Integer = 32
    Public Const LANG_CASHINOUT_CASHOUNTTRANSACTION As Integer = 33
    Public Const LANG_CASHINOUT_DISPLAYCOMPLETECASHINOUT As Integer = 34
    Public Const LANG_FRONTREPORT_MAIN As Integer = 35
    Public Const LANG_FRONTREPORT_DISPLAYCURRENTORDER As Integer = 36
    Public Const LANG_FRONTREPORT_DISPLAYHISTORYORDER As Integer = 37
    Public Const LANG_FRONTREPORT_OPERATIONCODEDESCRIPTION As Integer = 38
    Public Const LANG_FRONTREPORT_DISPLAYORDERBOOKRECORD As Integer = 39
    Public Const LANG_FRONTREPORT_DISPLAYREPRINTBILL As Integer = 40
    Public Const LANG_FRONTREPORT_DISPLAYRETURNPRODUCT = 41
    Public Const LANG_FRONTREPORT_SALEBYPRODUCT = 42
    Public Const LANG_FRONTREPORT_DISPLAYSTOCKINSALE = 43


    Public Const LANG_REWARDREDEEM_MAIN As Integer = 44
    Public Const LANG_REWARDREDEEM_REDEEMTRANSACTION As Integer = 45


    Public Const LANG_MANAGEORDER_BUFFETEXTENTPRODUCT As Integer = 46

    Public Const LANG_FULLTAX_MAIN As Integer = 47
    Public Const LANG_FULLTAX_SEARCHCUSTOMERANDADDRESS As Integer = 48
    Public Const LANG_FULLTAX_SEARCHFULLTAX As Integer = 49
    Public Const LANG_FULLTAX_PRINTMODULE As Integer = 50
    Public Const LANG_FULLTAX_PRINTHALFA4FORM As Integer = 51
    Public Const LANG_FULLTAX_PRINTRECEIPTFORM As Integer = 52
    Public Const LANG_REWARDREDEEM_REPRINTVOIDREDEEM As Integer = 53
    Public Const LANG_REPRINTALLBILL_MAIN As Integer = 54
    Public Const LANG_AUTHORZIEWINDOW As Integer = 55
    Public Const LANG_RETURNPRODUCT As Integer = 56
    Public Const LANG_INVENTORYATFRONT As Integer = 57
    Public Const LANG_PAYMENT_EXCHANGERATE As Integer = 58
    Public Const LANG_FRONTREPORT_DEPOSITREPORT As Integer = 59

    Public Const LANG_SHOPEXPENSE_EXPENSETRANSACTION As Integer = 60
    Public Const LANG_SHOPEXPENSE_DISPLAYCOMPLETESHOPEXPENSE As Integer = 61
    Public Const LANG_PTTFEATURE_BLUECARD As Integer = 62

    Public Const LANG_PAYMENT_PREPAID = 63
    Public Const LANG_CLONETRANSACTION = 64

    Public Const LANG_PAYMENT_PAYBYEVOUCHER = 65

    Public Const LANG_ORDER_EVOUCHER = 66

    Public Const LANG_LINKTOCOMANCHE = 67

    Public Const LANG_PAYMENT_PAYBYRBSC = 68

    Public Const LANG_SCDDISCOUNT As Integer = 69

    Public Const LANG_PREPAID_INFO As Integer = 70

    Public Const LANG_EXPORTOTHERSYSTEM_AOT As Integer = 71
    Public Const LANG_LINKTOOTHERSYSTEM_BUZZEBEE As Integer = 72
    Public Const LANG_LINKTOOTHERSYSTEM_VALUEDESIGN As Integer = 73
    Public Const LANG_EXPORTTOTEXTFILE_INVENONCLOUD As Integer = 74
    Public Const LANG_EXPORTTOTEXTFILE = 75
    Public Const LANG_PREPAID_SELECTTOPUPRECEIPT As Integer = 76

    Public Const LANG_PREPAID_REFUNDTOPUP As Integer = 77


    Public Const LANG_PREPAID_REPRINTVOIDREFUND As Integer = 78


    Public Const LANG_INVENTORY_MINIMUMSTOCK As Integer = 79

    Public Const LANG_LINKTOOTHERSYSTEM_INETLOGA As Integer = 80

    ''' <summary>
    ''' Both loaders join this name to a folder with the platform directory separator.
    ''' </summary>
    Const LANGUAGEXML_FILENAME As String = "LangModuleRes.xml"
    Const LANGUAGEXMLSCHEMA_FILENAME As String = "LangModuleRes.xsd"
    Public Shared languagePath As String
    ''' <summary>
    ''' Shared by all methods. An empty table means every lookup returns its default text.
    ''' </summary>
    Public Shared dtPOSLanguage As DataTable
    ''' <summary>
    ''' Picks the column read by GetLanguageText as "Lang" plus this number, so the default 2 reads
    ''' "Lang2".
    ''' </summary>
    Public Shared POSLangID As Integer = 2

    ''' <summary>
    ''' Reads the file into a DataSet and keeps only its first table. A missing file or bad XML is
    ''' written to the log file and leaves an empty table instead.
    ''' </summary>
    Public Shared Sub SetLanguageXMLFile(ByVal xmlFolder As String)
        Dim _ds As DataSet
        Dim _xmlFileNameWithPath As String

        _ds = New DataSet
        ' Clearing the table before reading means a failed load never leaves text from an earlier
        ' load in place.
        dtPOSLanguage = New DataTable

        Try
            _xmlFileNameWithPath = xmlFolder & System.IO.Path.DirectorySeparatorChar & LANGUAGEXML_FILENAME

            If Trim(_xmlFileNameWithPath) = "" Then
                dtPOSLanguage = New DataTable
            End If

            ' Without a schema, ReadXml infers the columns from the XML elements and types them as
            ' strings.
            _ds.ReadXml(_xmlFileNameWithPath)
            If _ds.Tables.Count = 0 Then
                dtPOSLanguage = New DataTable
            Else
                dtPOSLanguage = _ds.Tables(0)
            End If
        Catch ex As Exception
            clsUtilData.WriteDataToLogFile("Set Langauge XML File Failed.", ex.ToString)
            dtPOSLanguage = New DataTable
        End Try

    End Sub

    Public Shared Sub SetLanguageXMLFile()
        Dim _pathOfCurrentApp As String
        ' The file lies beside the program, whatever the working directory is.
        _pathOfCurrentApp = Application.StartupPath

        SetLanguageXMLFile(_pathOfCurrentApp)
    End Sub

    ''' <summary>
    ''' The folder comes from the database. A blank folder empties the table and returns at once,
    ''' leaving POSLangID as it was. Failures here are recorded through InsertErrorDetail instead of
    ''' the log file.
    ''' </summary>
    Public Shared Sub SetLanguageXMLFileFromTabletWebService(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim _resourceFolder As String
        Dim _ds As DataSet
        Dim _xmlFileNameWithPath As String

        _resourceFolder = Trim(FrontUtilMySQL.GetTabletResourceFolder(dbUtil, conn))
        If Trim(_resourceFolder) = "" Then
            dtPOSLanguage = New DataTable
            Exit Sub
        End If

        _ds = New DataSet
        dtPOSLanguage = New DataTable

        Try
            _xmlFileNameWithPath = _resourceFolder & System.IO.Path.DirectorySeparatorChar & LANGUAGEXML_FILENAME

            If Trim(_xmlFileNameWithPath) = "" Then
                dtPOSLanguage = New DataTable
            End If

            _ds.ReadXml(_xmlFileNameWithPath)
            If _ds.Tables.Count = 0 Then
                dtPOSLanguage = New DataTable
            Else
                dtPOSLanguage = _ds.Tables(0)
            End If

            ' This is reached only after ReadXml succeeds, so a failed tablet load keeps the
            ' earlier language column while emptying the table.
            POSLangID = 1
        Catch ex As Exception
            Dim strEx As String
            strEx = ex.ToString
            POSUtilSQL.InsertErrorDetail(dbUtil, conn, "Tablet WebService Language Folder : Set Language Failed At " & strEx)

            dtPOSLanguage = New DataTable
        End Try

    End Sub

    ''' <summary>
    ''' Finds rows matching both IDs and returns the current language column of the first match;
    ''' later duplicate rows are ignored. For example, formID 5, textID 3 and POSLangID 2 return
    ''' column Lang2 of the first row with FormID "5" and TextID "3".
    ''' </summary>
    Public Shared Function GetLanguageText(ByVal formID As Integer, ByVal textID As Integer, ByVal defaultText As String) As String
        Dim _expression As String
        Dim _selectedRows() As DataRow
        Dim _languageColumn As String

        ' The table is Nothing when no loader has run yet. Replacing it with an empty table makes
        ' the lookup return the default instead of failing.
        If dtPOSLanguage Is Nothing Then
            dtPOSLanguage = New DataTable
        End If

        If dtPOSLanguage.Rows.Count = 0 Then
            Return defaultText
        End If


        ' The values are quoted because the columns inferred from XML hold strings, so the filter
        ' compares text with text.
        _expression = "FormID = '" & formID & "' AND TextID = '" & textID & "'"

        Try
            ' Select throws when the table lacks a FormID or TextID column. The outer Catch then
            ' returns the default.
            _selectedRows = dtPOSLanguage.Select(_expression)
            If _selectedRows.Length = 0 Then
                Return defaultText
            End If

            _languageColumn = "Lang" & POSLangID

            Try
                ' A missing language column, or a DBNull value that cannot be converted to String,
                ' throws here and is turned into the default text.
                Return _selectedRows(0).Item(_languageColumn)
            Catch ex As Exception
                Return defaultText
            End Try

        Catch ex As Exception
            Return defaultText
        End Try

    End Function
End Class
