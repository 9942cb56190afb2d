' Stand-in for the OPOS receipt printer control (COPTRLib): a device, not to be had here.
' It keeps what it was asked in public fields a caller can read.

Namespace COPTRLib

    Public Class OPOSPOSPrinterClass

        Public DeviceName As String
        Public LogoPath As String
        Public PrintedText As String = ""
        Public Opened As Boolean

        ' Appends the data to PrintedText; nothing is printed. Returns 0 (success).
        Public Function PrintNormal(ByVal station As Integer, ByVal data As String) As Integer
            PrintedText = PrintedText & data
            Return 0
        End Function

    End Class

End Namespace
