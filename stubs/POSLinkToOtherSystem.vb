' Stand-in for the link to other systems (POSLinkToOtherSystem): the iNetLoga system is another
' program, not to be had here. It keeps what it was asked in public fields.

Namespace POSLinkToOtherSystem

    Public Class POSLinkToOtherSystem

        Public HasiNetLogaFeature As Boolean
        Public LoggedOut As Boolean

        Public Sub iNetLoga_LogOutWhenExitProgram()
            LoggedOut = True
        End Sub

    End Class

End Namespace
