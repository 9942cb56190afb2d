' Stand-in for the AMS.Profile XML profile library (AMS.Profile.Xml): no registry serves it, so this is a
' small working replacement that really reads and writes the profile file. Its file format is its own:
'   <?xml version="1.0" encoding="utf-8"?>
'   <profile><section name="S"><entry name="E">value</entry></section></profile>
' A missing file reads as empty. Section and entry names are matched exactly.

Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace AMS.Profile

    Public Class Xml

        Private Const RootNodeName As String = "profile"
        Private Const SectionNodeName As String = "section"
        Private Const EntryNodeName As String = "entry"
        Private Const NameAttribute As String = "name"

        ''' <summary>The path of the profile file.</summary>
        Public Property Name As String

        ''' <summary>The entry's text, or Nothing when the file, section or entry is missing.</summary>
        Public Function GetValue(ByVal section As String, ByVal entry As String) As Object
            Dim doc As XmlDocument = LoadDocument()
            If doc Is Nothing Then
                Return Nothing
            End If
            Dim entryNode As XmlElement = FindEntry(FindSection(doc, section), entry)
            If entryNode Is Nothing Then
                Return Nothing
            End If
            Return entryNode.InnerText
        End Function

        ''' <summary>The entry's text, or defaultValue when the entry is missing or its text is empty.</summary>
        Public Function GetValue(ByVal section As String, ByVal entry As String, ByVal defaultValue As String) As String
            Return DirectCast(GetValue(section, entry, CObj(defaultValue)), String)
        End Function

        ''' <summary>
        ''' The entry's text, or defaultValue (Nothing included) when the entry is missing or its text is
        ''' empty. A default typed as Object, such as another GetValue's result, comes here.
        ''' </summary>
        Public Function GetValue(ByVal section As String, ByVal entry As String, ByVal defaultValue As Object) As Object
            Dim value As Object = GetValue(section, entry)
            If value Is Nothing OrElse CStr(value) = "" Then
                Return defaultValue
            End If
            Return value
        End Function

        ''' <summary>The entry's text as an Integer, or defaultValue when the entry is missing, empty or not an integer.</summary>
        Public Function GetValue(ByVal section As String, ByVal entry As String, ByVal defaultValue As Integer) As Integer
            Dim value As Object = GetValue(section, entry)
            Dim result As Integer
            If value Is Nothing Then
                Return defaultValue
            End If
            If Not Integer.TryParse(CStr(value), NumberStyles.Integer, CultureInfo.InvariantCulture, result) Then
                Return defaultValue
            End If
            Return result
        End Function

        ''' <summary>
        ''' Stores the value (Nothing as empty text), creating the file, section and entry as needed,
        ''' and saves the file at once.
        ''' </summary>
        Public Sub SetValue(ByVal section As String, ByVal entry As String, ByVal value As Object)
            If Name Is Nothing OrElse Name = "" Then
                Throw New InvalidOperationException("The profile file name (Name) is not set.")
            End If

            Dim doc As XmlDocument = LoadDocument()
            If doc Is Nothing Then
                doc = New XmlDocument
            End If
            If doc.DocumentElement Is Nothing Then
                doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
                doc.AppendChild(doc.CreateElement(RootNodeName))
            End If

            Dim sectionNode As XmlElement = FindSection(doc, section)
            If sectionNode Is Nothing Then
                sectionNode = doc.CreateElement(SectionNodeName)
                sectionNode.SetAttribute(NameAttribute, section)
                doc.DocumentElement.AppendChild(sectionNode)
            End If

            Dim entryNode As XmlElement = FindEntry(sectionNode, entry)
            If entryNode Is Nothing Then
                entryNode = doc.CreateElement(EntryNodeName)
                entryNode.SetAttribute(NameAttribute, entry)
                sectionNode.AppendChild(entryNode)
            End If

            Dim text As String = ""
            If Not value Is Nothing Then
                text = Convert.ToString(value, CultureInfo.InvariantCulture)
            End If
            entryNode.InnerText = text

            Call SaveDocument(doc)
        End Sub

        Public Function HasSection(ByVal section As String) As Boolean
            Dim doc As XmlDocument = LoadDocument()
            If doc Is Nothing Then
                Return False
            End If
            Return Not FindSection(doc, section) Is Nothing
        End Function

        Public Function HasEntry(ByVal section As String, ByVal entry As String) As Boolean
            Dim doc As XmlDocument = LoadDocument()
            If doc Is Nothing Then
                Return False
            End If
            Return Not FindEntry(FindSection(doc, section), entry) Is Nothing
        End Function

        ' The profile as a document, or Nothing when there is no file (or it is empty).
        Private Function LoadDocument() As XmlDocument
            If Name Is Nothing OrElse Name = "" Then
                Return Nothing
            End If
            If Not File.Exists(Name) Then
                Return Nothing
            End If
            If New FileInfo(Name).Length = 0 Then
                Return Nothing
            End If
            Dim doc As New XmlDocument
            doc.Load(Name)
            Return doc
        End Function

        Private Sub SaveDocument(ByVal doc As XmlDocument)
            Dim settings As New XmlWriterSettings
            settings.Encoding = New System.Text.UTF8Encoding(False)
            settings.Indent = True
            Using writer As XmlWriter = XmlWriter.Create(Name, settings)
                doc.Save(writer)
            End Using
        End Sub

        Private Shared Function FindSection(ByVal doc As XmlDocument, ByVal section As String) As XmlElement
            If doc Is Nothing OrElse doc.DocumentElement Is Nothing Then
                Return Nothing
            End If
            Return FindChild(doc.DocumentElement, SectionNodeName, section)
        End Function

        Private Shared Function FindEntry(ByVal sectionNode As XmlElement, ByVal entry As String) As XmlElement
            If sectionNode Is Nothing Then
                Return Nothing
            End If
            Return FindChild(sectionNode, EntryNodeName, entry)
        End Function

        ' The first child element with this tag whose name attribute equals name exactly.
        Private Shared Function FindChild(ByVal parent As XmlElement, ByVal tagName As String, ByVal name As String) As XmlElement
            For Each node As XmlNode In parent.ChildNodes
                Dim element As XmlElement = TryCast(node, XmlElement)
                If Not element Is Nothing AndAlso element.Name = tagName AndAlso element.GetAttribute(NameAttribute) = name Then
                    Return element
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
