Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace pRoMiSeProgramProperty

    ''' <summary>
    ''' The program properties of the front program, one entry per PropertyID.
    ''' </summary>
    Public Class ProgramPropertyFunction

        ''' <summary>
        ''' The ProgramTypeID value that selects the front program's rows in ProgramPropertyValue.
        ''' </summary>
        Public Const FRONT_PROGRAM_TYPE_ID As Integer = 1

        ''' <summary>
        ''' The list holds copies of this Structure, so an entry's field cannot be changed in place.
        ''' SetProgramPropertyData replaces the whole entry instead.
        ''' </summary>
        Public Structure ProgramProperty_Data
            Public PropertyID As Integer
            Public PropertyValue As Integer
            Public PropertyTextValue As String
            Public PropertyDateValue As Date
        End Structure

        ''' <summary>
        ''' Reads the front program's rows of ProgramPropertyValue. When a PropertyID has several
        ''' keys, the lowest KeyID is taken.
        ''' </summary>
        Public Shared Function ListProgramPropertyData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As List(Of ProgramProperty_Data)
            Dim sql As String
            Dim dt As DataTable
            Dim propertyList As New List(Of ProgramProperty_Data)
            Dim propertyData As ProgramProperty_Data

            ' Sorting by PropertyID and then KeyID puts each property's lowest KeyID first. The
            ' loop keeps only the first row of each.
            sql = "Select PropertyID, PropertyValue, PropertyTextValue, PropertyDateValue From ProgramPropertyValue " & _
                  "Where ProgramTypeID = @ProgramTypeID Order By PropertyID, KeyID "
            dt = dbUtil.List(sql, conn, New MySqlParameter("@ProgramTypeID", FRONT_PROGRAM_TYPE_ID))

            For i As Integer = 0 To dt.Rows.Count - 1
                ' A repeat is skipped. For example, rows (7, KeyID 1) and (7, KeyID 2) keep only
                ' the KeyID 1 values. Each check scans the list built so far.
                If IndexOfProperty(propertyList, dt.Rows(i)("PropertyID")) = -1 Then
                    propertyData = New ProgramProperty_Data
                    propertyData.PropertyID = dt.Rows(i)("PropertyID")
                    propertyData.PropertyValue = dt.Rows(i)("PropertyValue")
                    ' A NULL text value is stored as "".
                    If IsDBNull(dt.Rows(i)("PropertyTextValue")) Then
                        propertyData.PropertyTextValue = ""
                    Else
                        propertyData.PropertyTextValue = dt.Rows(i)("PropertyTextValue")
                    End If
                    ' A NULL date is stored as Date.MinValue, which marks that no date is set.
                    If IsDBNull(dt.Rows(i)("PropertyDateValue")) Then
                        propertyData.PropertyDateValue = Date.MinValue
                    Else
                        propertyData.PropertyDateValue = dt.Rows(i)("PropertyDateValue")
                    End If
                    propertyList.Add(propertyData)
                End If
            Next

            Return propertyList
        End Function

        ''' <summary>
        ''' Returns the first match. Both a Nothing list and a missing property give -1.
        ''' </summary>
        Private Shared Function IndexOfProperty(ByVal propertyList As List(Of ProgramProperty_Data), ByVal propertyID As Integer) As Integer
            If propertyList Is Nothing Then
                Return -1
            End If
            For i As Integer = 0 To propertyList.Count - 1
                If propertyList(i).PropertyID = propertyID Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The value of the property, or defaultValue when the list has no such property.
        ''' </summary>
        Public Shared Function GetProgramPropertyValue(ByVal propertyList As List(Of ProgramProperty_Data), ByVal propertyID As Integer, ByVal defaultValue As Integer) As Integer
            ' The lookup alone decides whether the default is used. A stored value equal to
            ' defaultValue looks the same to the caller.
            Dim index As Integer = IndexOfProperty(propertyList, propertyID)
            If index = -1 Then
                Return defaultValue
            End If
            Return propertyList(index).PropertyValue
        End Function

        ''' <summary>
        ''' Returns the stored text, "" when the column was NULL, or defaultValue when the property
        ''' is absent.
        ''' </summary>
        Public Shared Function GetProgramPropertyTextValue(ByVal propertyList As List(Of ProgramProperty_Data), ByVal propertyID As Integer, ByVal defaultValue As String) As String
            Dim index As Integer = IndexOfProperty(propertyList, propertyID)
            If index = -1 Then
                Return defaultValue
            End If
            Return propertyList(index).PropertyTextValue
        End Function

        ''' <summary>
        ''' Replaces the entry of the property, or adds one when the list has none. Only the list in
        ''' memory changes.
        ''' </summary>
        Public Shared Sub SetProgramPropertyData(ByVal propertyList As List(Of ProgramProperty_Data), ByVal propertyID As Integer, _
                                                 ByVal propertyValue As Integer, ByVal propertyTextValue As String, ByVal propertyDateValue As Date)
            Dim propertyData As New ProgramProperty_Data
            ' propertyList must not be Nothing. IndexOfProperty then returns -1, and Add would
            ' throw on the Nothing list.
            Dim index As Integer = IndexOfProperty(propertyList, propertyID)

            propertyData.PropertyID = propertyID
            propertyData.PropertyValue = propertyValue
            propertyData.PropertyTextValue = propertyTextValue
            propertyData.PropertyDateValue = propertyDateValue

            If index = -1 Then
                propertyList.Add(propertyData)
            Else
                ' The whole entry is replaced, including the date and text, so any value not
                ' passed in is overwritten.
                propertyList(index) = propertyData
            End If
        End Sub

    End Class

End Namespace
