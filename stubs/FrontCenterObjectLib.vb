' Stand-in for the print manager link (FrontCenterObjectLib): the print manager is another program,
' not to be had here. Nothing is sent; it keeps what it was asked in shared fields. A server address
' is accepted when it parses as an IP address.

Namespace FrontCenterObjectLib

    Public Class FrontObjLib

        ' Last call to SendMessageToPrintManagerServerFromPrintDataFromDB.
        Public Shared LastServerIPAddress As String
        Public Shared LastServerTransID As Integer
        Public Shared LastServerTransComID As Integer
        Public Shared LastServerFromComputerID As Integer
        Public Shared LastServerFromStaffID As Integer
        Public Shared LastServerTableID As Integer

        ' Last call to SendMessageToFrontPrintManager.
        Public Shared LastFrontTransID As Integer
        Public Shared LastFrontTransComID As Integer
        Public Shared LastFrontFromComputerID As Integer

        Public Shared Function SendMessageToPrintManagerServerFromPrintDataFromDB(ByVal ipAddress As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer, ByVal fromStaffID As Integer, ByVal tableID As Integer, ByRef errorMessage As String) As Boolean
            LastServerIPAddress = ipAddress
            LastServerTransID = transID
            LastServerTransComID = transComID
            LastServerFromComputerID = fromComputerID
            LastServerFromStaffID = fromStaffID
            LastServerTableID = tableID
            Dim address As System.Net.IPAddress = Nothing
            If System.Net.IPAddress.TryParse(ipAddress, address) Then
                errorMessage = ""
                Return True
            End If
            errorMessage = "The print manager server address """ & ipAddress & """ is not an IP address."
            Return False
        End Function

        Public Shared Sub SendMessageToFrontPrintManager(ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer)
            LastFrontTransID = transID
            LastFrontTransComID = transComID
            LastFrontFromComputerID = fromComputerID
        End Sub

    End Class

End Namespace
