Imports System.Globalization
Imports POSTypeClass

Namespace pRoMiSeUtil

    ''' <summary>
    ''' Shared helpers for SQL text, fonts, rounding and reader settings.
    ''' </summary>
    Public Class pRoMiSeUtil

        ''' <summary>
        ''' Escapes a value for use inside single quotes in SQL: "O'Neil" becomes "O''Neil".
        ''' </summary>
        Public Shared Function ReplaceSuitableStringForSQL(ByVal value As String) As String
            If value Is Nothing Then
                Return ""
            End If
            Return value.Replace("\", "\\").Replace("'", "''")
        End Function

        ''' <summary>
        ''' A ready, quoted MySQL date literal, for example '2024-03-09'.
        ''' </summary>
        Public Shared Function FormatDateForMySQL(ByVal dateValue As Date) As String
            Return "'" & dateValue.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>
        ''' Reads a font from the "Name, 14pt" form kept in the profile, optionally followed by
        ''' ", style=Bold, Italic". An empty or unreadable text gives the default font.
        ''' </summary>
        Public Shared Function FontFromRegistry(ByVal fontString As String) As Font
            Dim parts() As String
            Dim fontSize As Single
            Dim style As FontStyle = FontStyle.Regular
            Dim oneStyle As FontStyle

            If fontString Is Nothing OrElse Trim(fontString) = "" Then
                Return SystemFonts.DefaultFont
            End If

            parts = Split(fontString, ",")
            If parts.Length < 2 OrElse Trim(parts(0)) = "" OrElse _
               Not Single.TryParse(Trim(parts(1)).Replace("pt", ""), NumberStyles.Float, CultureInfo.InvariantCulture, fontSize) OrElse fontSize <= 0 Then
                Return SystemFonts.DefaultFont
            End If

            For i As Integer = 2 To parts.Length - 1
                If [Enum].TryParse(Trim(parts(i)).Replace("style=", ""), oneStyle) Then
                    style = style Or oneStyle
                End If
            Next

            Return New Font(Trim(parts(0)), fontSize, style)
        End Function

        ''' <summary>
        ''' The "Name, 14pt" form that FontFromRegistry reads. The name is the one asked for, even
        ''' where the system draws the font with a substitute.
        ''' </summary>
        Public Shared Function FontToDisplayString(ByVal displayFont As Font) As String
            Dim fontName As String = displayFont.OriginalFontName
            Dim fontString As String

            If fontName Is Nothing OrElse fontName = "" Then
                fontName = displayFont.Name
            End If
            fontString = fontName & ", " & displayFont.SizeInPoints.ToString(CultureInfo.InvariantCulture) & "pt"
            If displayFont.Style <> FontStyle.Regular Then
                fontString &= ", style=" & displayFont.Style.ToString()
            End If
            Return fontString
        End Function

        ''' <summary>
        ''' Rounds a price by one of the 14 rounding types: nearest, up (Large, Top) or down (Small,
        ''' Bottom) to 1, 0.25, 0.5 or 5, nearest 0.05 for To_five_one_Decimal, and No_Rounding to
        ''' noDigitForRoundingDecimal decimal digits. unitPowerOfTen scales the unit by 10 ^ n; 0
        ''' keeps it. Halves round away from zero.
        ''' </summary>
        Public Shared Function RoundingPrice(ByVal price As Decimal, ByVal roundingType As RoundType, _
                                             ByVal unitPowerOfTen As Integer, ByVal noDigitForRoundingDecimal As Integer) As Decimal
            Dim unit As Decimal
            Dim direction As Integer

            Select Case roundingType
                Case RoundType.Nearest_One_Baht, RoundType.Large_One_Baht, RoundType.Small_One_Baht
                    unit = 1
                Case RoundType.Nearest_Quarter, RoundType.Large_Quarter, RoundType.Small_Quarter
                    unit = 0.25D
                Case RoundType.Nearest_Half, RoundType.Large_Half, RoundType.Small_Half
                    unit = 0.5D
                Case RoundType.To_five, RoundType.Top_five, RoundType.Bottom_five
                    unit = 5
                Case RoundType.To_five_one_Decimal
                    unit = 0.05D
                Case Else
                    Return Math.Round(price, noDigitForRoundingDecimal, MidpointRounding.AwayFromZero)
            End Select

            unit = unit * CDec(10 ^ unitPowerOfTen)

            Select Case roundingType
                Case RoundType.Large_One_Baht, RoundType.Large_Quarter, RoundType.Large_Half, RoundType.Top_five
                    direction = 1
                Case RoundType.Small_One_Baht, RoundType.Small_Quarter, RoundType.Small_Half, RoundType.Bottom_five
                    direction = -1
                Case Else
                    direction = 0
            End Select

            If direction > 0 Then
                Return Math.Ceiling(price / unit) * unit
            ElseIf direction < 0 Then
                Return Math.Floor(price / unit) * unit
            Else
                Return Math.Round(price / unit, MidpointRounding.AwayFromZero) * unit
            End If
        End Function

        ''' <summary>
        ''' The reader settings keep their first settings row (Nothing when there is none).
        ''' </summary>
        Public Shared Function SetBarCodeReadingSettingData(ByVal dtBarcode As DataTable) As MaterialBarCodeReadingSetting
            Return New MaterialBarCodeReadingSetting With {.SettingRow = SettingsRow_Data.FirstRowOf(dtBarcode)}
        End Function

        Public Shared Function SetStaffTextBarCodeReadingSettingData(ByVal dtStaffTextBarcode As DataTable) As StaffTextBarCodeReadingSetting
            Return New StaffTextBarCodeReadingSetting With {.SettingRow = SettingsRow_Data.FirstRowOf(dtStaffTextBarcode)}
        End Function

    End Class

End Namespace
