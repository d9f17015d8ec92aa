Namespace Digitizer

    ''' <summary>
    ''' One AccuGold device that the USB driver lists: its description, serial, the driver's index
    ''' and whether it is already open (for example by another process).
    ''' </summary>
    Public Class DeviceEnumeratorItem
        Public Property Description As String
        Public Property Serial As String
        Public Property DeviceIndex As UInteger
        Public Property IsOpen As Boolean
    End Class

End Namespace
