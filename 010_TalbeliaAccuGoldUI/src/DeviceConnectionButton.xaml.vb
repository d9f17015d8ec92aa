Imports System.Windows

''' <summary>
''' The visual states Offline, Online, Measuring and Polling are declared in XAML; none are set
''' here.
''' </summary>
Public Class DeviceConnectionButton


    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

End Class
