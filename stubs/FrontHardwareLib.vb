' Stand-in for the cash drawer hardware library (FrontHardwareLib): USB and digital-output drawers,
' not to be had here. It keeps what it was asked in shared fields.

Namespace FrontHardwareLib

    Public Class HardwareOPOS

        Public Shared LastDrawerPort As Integer
        Public Shared DigitalOutputOpenCount As Integer

        Public Shared Sub SendCmdOpenCashDrawer(ByVal port As Integer)
            LastDrawerPort = port
        End Sub

        Public Shared Sub OpenGPOS_CashDrawer()
            DigitalOutputOpenCount = DigitalOutputOpenCount + 1
        End Sub

    End Class

End Namespace
