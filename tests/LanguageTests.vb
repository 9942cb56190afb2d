Imports System.IO

''' <summary>
''' Screen text from LangModuleRes.xml.
''' </summary>
Public Class LanguageTests

    ''' <summary>
    ''' A GUID in the folder name makes each call's folder unique; the single row puts text 1 of
    ''' form 4 in the Lang1 and Lang2 columns, and callers pass the returned folder to
    ''' SetLanguageXMLFile.
    ''' </summary>
    Public Shared Function WriteLanguageFile() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "frontutil_lang_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "LangModuleRes.xml"), _
            "<LangModuleRes><Text><FormID>4</FormID><TextID>1</TextID><Lang1>Printer not found</Lang1><Lang2>ไม่พบเครื่องพิมพ์</Lang2></Text></LangModuleRes>")
        Return folder
    End Function

    <Fact>
    Public Sub TextComesFromTheLanguageColumnOrTheDefault()
        Dim folder As String = WriteLanguageFile()
        POSLanguageFunction.SetLanguageXMLFile(folder)
        ' POSLangID chooses the LangN column; text ID 2 has no row and language 3 has no Lang3
        ' column, so both lookups return the default.
        POSLanguageFunction.POSLangID = 1
        Assert.Equal("Printer not found", POSLanguageFunction.GetLanguageText(4, 1, "default"))
        Assert.Equal("default", POSLanguageFunction.GetLanguageText(4, 2, "default"))
        POSLanguageFunction.POSLangID = 3
        Assert.Equal("default", POSLanguageFunction.GetLanguageText(4, 1, "default"))

        ' Called with no folder, SetLanguageXMLFile is expected to read the file beside the
        ' program; Finally deletes the copy so later tests cannot pick it up.
        Dim fileBesideProgram As String = Path.Combine(Application.StartupPath, "LangModuleRes.xml")
        Try
            File.Copy(Path.Combine(folder, "LangModuleRes.xml"), fileBesideProgram, True)
            POSLanguageFunction.POSLangID = 2
            POSLanguageFunction.SetLanguageXMLFile()
            Assert.Equal("ไม่พบเครื่องพิมพ์", POSLanguageFunction.GetLanguageText(4, 1, "default"))
        Finally
            File.Delete(fileBesideProgram)
        End Try

        ' A folder with no language file makes every lookup return the default.
        POSLanguageFunction.SetLanguageXMLFile(Path.Combine(folder, "missing"))
        Assert.Equal("default", POSLanguageFunction.GetLanguageText(4, 1, "default"))
    End Sub
End Class
