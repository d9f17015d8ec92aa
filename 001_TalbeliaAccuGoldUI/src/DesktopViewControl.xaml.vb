' Lets other code switch this control's measurement views through the MVVM Light default
' messenger. The constructor registers one handler per navigation message after
' InitializeComponent, so the named elements exist before any message arrives, and each handler
' only sets IsSelected on its element.
Imports Talbelia.AccuGold.UI.Views
Imports Talbelia.AccuGold.UI.Views.YukonViews
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports GalaSoft.MvvmLight.Messaging
Imports System.ComponentModel
Imports Obdedex.BuildingBlocks.Tracking
Imports System.Windows.Threading
Imports System.ComponentModel.Composition
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports Obdedex.LogWrapper


Public Class DesktopViewControl
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Messenger.Default.Register(Of ChangeToMeasurementMainViewMessage)(Me, AddressOf OnChangeToMeasurementMainView)
        Messenger.Default.Register(Of ChangeToMeasurementWaveViewMessage)(Me, AddressOf OnChangeToMeasurementWaveView)
        Messenger.Default.Register(Of ChangeToMeasurementListViewMessage)(Me, AddressOf OnChangeToMeasurementListView)
    End Sub

    Private Sub OnChangeToMeasurementMainView(msg As ChangeToMeasurementMainViewMessage)
        MeasureTab.IsSelected = True
    End Sub

    ''' <summary>
    ''' CompanionView sends this message when its wave matrix is clicked while waves exist.
    ''' </summary>
    Private Sub OnChangeToMeasurementWaveView(ByVal msg As ChangeToMeasurementWaveViewMessage)
        WaveTab.IsSelected = True
    End Sub

    Private Sub OnChangeToMeasurementListView(msg As ChangeToMeasurementListViewMessage)
        ListTab.IsSelected = True
    End Sub

End Class
