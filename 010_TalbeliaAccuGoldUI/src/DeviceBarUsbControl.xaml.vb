Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Messages.UI

''' <summary>
''' The code-behind only loads the XAML, which arranges the named child controls in two grid rows.
''' </summary>
Public Class DeviceBarUsbControl

    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

End Class
