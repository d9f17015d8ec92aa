' Code-behind for a tabbed view that switches tabs on navigation messages from the MVVM Light
' default Messenger. Each of three message types selects one tab, so any sender, such as
' CompanionView's mouse-up handler, can change the shown tab without holding a reference to this
' control.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Partial Public Class DesktopViewControl
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Messenger.Default.Register(Of ChangeToMeasurementMainViewMessage)(Me, AddressOf OnChangeToMeasurementMainView)
        Messenger.Default.Register(Of ChangeToMeasurementWaveViewMessage)(Me, AddressOf OnChangeToMeasurementWaveView)
        Messenger.Default.Register(Of ChangeToMeasurementListViewMessage)(Me, AddressOf OnChangeToMeasurementListView)
    End Sub

    Private Sub OnChangeToMeasurementMainView(ByVal msg As ChangeToMeasurementMainViewMessage)
        MeasureTab.IsSelected = True
    End Sub

    Private Sub OnChangeToMeasurementWaveView(ByVal msg As ChangeToMeasurementWaveViewMessage)
        WaveTab.IsSelected = True
    End Sub

    Private Sub OnChangeToMeasurementListView(ByVal msg As ChangeToMeasurementListViewMessage)
        ListTab.IsSelected = True
    End Sub
End Class
