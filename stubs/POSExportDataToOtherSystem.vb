' Stand-in for the data export to other systems (POSExportDataToOtherSystem): another system, not to be
' had here. The caller only declares a field of this type.

Namespace POSExportDataToOtherSystem

    Public Class POSExportDataToOtherSystem

    End Class

End Namespace
