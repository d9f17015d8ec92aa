' Announces changed Yukon calibrations, carrying the read-only calibration collection and the
' selected calibration together in one message.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages
Public Class YukonCalibrationsChangedMessage : Inherits MessageBase
    Public ReadOnly Property Calibrations As ReadOnlyCollection(Of YukonCalibration)
    Public ReadOnly Property SelectedCalibration As YukonCalibration

    ''' <summary>
    ''' Nothing here checks that selectedCalibration is an element of calibrations, or that either
    ''' argument is non-null.
    ''' </summary>
    Public Sub New(calibrations As ReadOnlyCollection(Of YukonCalibration), selectedCalibration As YukonCalibration)
        Me.Calibrations = calibrations
        Me.SelectedCalibration = selectedCalibration
    End Sub
End Class

End Namespace
