' Stand-in for the serial port library (POSSerialPort): a serial cash drawer is not to be had here.
' It keeps the port settings it was given in a shared field.

Namespace POSSerialPort

    Public Enum CommPortType
        RS232 = 0
        RS422 = 1
        RS485 = 2
        USBPrinterPort = 3
        DigitalOutput = 4
    End Enum

    Public Structure POSPort
        Public Const DEFAULT_BAUDRATE As Integer = 9600

        Public DrawerPort As Integer
        Public PoleDisplayPort As Integer
        Public PoleDisplayLineNo As Integer
        Public PoleDisplayDefaultDisplayText As String
        Public PoleDisplayPortType As CommPortType
        Public PortBaudRate As Integer
        Public DrawerBaudRate As Integer
        Public DrawerCommandFromPrinter As String
        Public DrawerPortType As CommPortType
    End Structure

    Public Class POSSerialDrawer

        Public Shared LastPortProperty As POSPort
        Public Shared OpenCount As Integer

        Public Shared Sub OpenSerialPortDrawer(ByVal portProperty As POSPort)
            LastPortProperty = portProperty
            OpenCount = OpenCount + 1
        End Sub

    End Class

End Namespace
