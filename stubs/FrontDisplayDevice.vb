' Stand-in for the customer (pole) display library (FrontDisplayDevice): a device, not to be had here.
' It counts the calls in a shared field.

Namespace FrontDisplayDevice

    Public Class FrontDisplayDevice

        Public Shared DisplayDefaultTextCount As Integer

        Public Shared Sub DisplayDefaultTextInDisplayDevice()
            DisplayDefaultTextCount = DisplayDefaultTextCount + 1
        End Sub

    End Class

End Namespace
