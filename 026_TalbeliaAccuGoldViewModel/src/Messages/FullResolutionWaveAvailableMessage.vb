' Delivers a full resolution wave as a measurement item collection together with its YukonRawId;
' both values are read-only and fixed at construction.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement

Namespace Messages
Public Class FullResolutionWaveAvailableMessage : Inherits MessageBase
    Public ReadOnly Property YukonRawId As Integer
    Public ReadOnly Property WaveItems As MeasurementItemCollection

    Public Sub New(yukonRawId As Integer, waveItems As MeasurementItemCollection)
        Me.YukonRawId = yukonRawId
        Me.WaveItems = waveItems
    End Sub
End Class
End Namespace
