' Stand-in for the maker's OPOS printing helper (POSOPOSPrintUtil): it drives an OPOS device, not to be
' had here. It keeps what it was asked in shared fields. A printer opens only by its device name.

Namespace POSOPOSPrintUtil

    Public Class ReceiptPrintUtil

        Public Shared LastPrinter As COPTRLib.OPOSPOSPrinterClass
        Public Shared ReleasedPrinter As COPTRLib.OPOSPOSPrinterClass
        Public Shared LastDrawerName As String

        Public Shared Function InitializeOPOSReceiptPrinter(ByVal printerName As String, ByVal headerLogoPath As String) As COPTRLib.OPOSPOSPrinterClass
            If printerName Is Nothing OrElse printerName = "" Then
                Return Nothing
            End If
            Dim printer As New COPTRLib.OPOSPOSPrinterClass
            printer.DeviceName = printerName
            printer.LogoPath = headerLogoPath
            printer.Opened = True
            LastPrinter = printer
            Return printer
        End Function

        Public Shared Sub ReleaseOPOSPrinter(ByVal printer As COPTRLib.OPOSPOSPrinterClass)
            If Not printer Is Nothing Then
                printer.Opened = False
            End If
            ReleasedPrinter = printer
        End Sub

        Public Shared Sub OpenCashDrawer(ByVal drawerName As String)
            LastDrawerName = drawerName
        End Sub

    End Class

End Namespace
