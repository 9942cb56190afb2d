' Stand-in for the OPOS receipt printer control (COPTRLib): a device, not to be had here.
' It keeps what it was asked in public fields a caller can read.

Namespace COPTRLib

    Public Class OPOSPOSPrinterClass

        Public DeviceName As String
        Public LogoPath As String
        Public PrintedText As String = ""
        Public Opened As Boolean

        ' Appends the data to PrintedText; nothing is printed. Returns 0 (success), or 101 (closed)
        ' with nothing added when the printer is not open.
        Public Function PrintNormal(ByVal station As Integer, ByVal data As String) As Integer
            If Not Opened Then
                Return 101
            End If
            PrintedText = PrintedText & data
            Return 0
        End Function

    End Class

End Namespace
