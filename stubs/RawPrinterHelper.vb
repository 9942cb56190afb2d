' Stand-in for the raw printer helper that sends a drawer command through the receipt printer
' (RawPrinterHelper): a printer port, not to be had here. It keeps what it was asked in shared fields.

Public Class RawPrinterHelper

    Public Shared LastPrinterName As String
    Public Shared LastDrawerCommand As String

    Public Shared Sub OpenDKPortDrawer(ByVal printerName As String, ByVal drawerCommand As String)
        LastPrinterName = printerName
        LastDrawerCommand = drawerCommand
    End Sub

End Class
