' Messenger message pairing the full calibration list with the selected calibration. Both
' references are stored as given, without checks or copies, and exposed read-only. SettingsAdapter
' sends it only when the list holds at least one calibration.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike

Namespace Messages

  Public Class KlondikeCalibrationsChangedMessage
    Inherits MessageBase

    Private ReadOnly _calibrations As ReadOnlyCollection(Of KlondikeCalibration)
    Private ReadOnly _selectedCalibration As KlondikeCalibration
    Public ReadOnly Property Calibrations As ReadOnlyCollection(Of KlondikeCalibration)
      Get
        Return _calibrations
      End Get
    End Property

    Public ReadOnly Property SelectedCalibration As KlondikeCalibration
      Get
        Return _selectedCalibration
      End Get
    End Property

    Public Sub New(calibrations As ReadOnlyCollection(Of KlondikeCalibration), selectedCalibration As KlondikeCalibration)

      _calibrations = calibrations
      _selectedCalibration = selectedCalibration
    End Sub

  End Class
End Namespace
