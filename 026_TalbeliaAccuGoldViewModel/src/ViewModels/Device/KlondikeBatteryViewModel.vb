' Exposes the device's battery data for binding. The data comes from messenger notifications and
' is withheld while the last reported device state is not an online state. Battery and state
' messages arrive separately, so each handler checks the stored state.
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages


Namespace ViewModels.Device

    Public Class KlondikeBatteryViewModel
        Inherits GalaSoft.MvvmLight.ViewModelBase

        Private _batteryData As YukonBatteryData
        ''' <summary>
        ''' Holds the enum's default value until the first state message arrives, and
        ''' HideBatteryState judges by that value.
        ''' </summary>
        Private _lastYukonState As YukonState

        Public Property BatteryData As YukonBatteryData
            Get
                Return _batteryData
            End Get
            Private Set(value As YukonBatteryData)
                _batteryData = value
                RaisePropertyChanged("BatteryData")
            End Set
        End Property

        Public Sub New()
            MyBase.MessengerInstance.Register(Of YukonBatteryDataChangedMessage)(Me, AddressOf OnBatteryDataChangedMessage)
            MyBase.MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        End Sub

        ''' <summary>
        ''' Data received while offline is replaced by Nothing, not kept for later.
        ''' </summary>
        Private Sub OnBatteryDataChangedMessage(msg As YukonBatteryDataChangedMessage)
            Dim batData As YukonBatteryData = msg.Content
            If HideBatteryState() Then
                batData = Nothing
            End If
            BatteryData = batData
        End Sub

        Private Sub OnStateChangedMessage(obj As YukonStateChangedMessage)
            _lastYukonState = obj.Content
            If HideBatteryState() Then
                ' Going offline clears the data, but going back online does not restore it; only
                ' the next battery message does.
                BatteryData = Nothing
            End If
        End Sub

        Private Function HideBatteryState() As Boolean
            Return Not YukonStateChecker.IsOnlineState(_lastYukonState)
        End Function

        ''' <summary>
        ''' Both handlers are unregistered with the same delegates used in New before the base
        ''' cleanup runs.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MyBase.MessengerInstance.Unregister(Of YukonBatteryDataChangedMessage)(Me, AddressOf OnBatteryDataChangedMessage)
            MyBase.MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
            MyBase.Cleanup()
        End Sub

    End Class

End Namespace
