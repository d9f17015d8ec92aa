' Requests setting values carried as a list of item type and value pairs; one constructor wraps a
' single pair in a one-element list.
Imports System.Collections.Generic
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Messages
Public Class RequestSetSettingsMessage : Inherits MessageBase
    Public Sub New(identifier As ItemType, value As ValueBase)
        _settings = New List(Of (ItemType, ValueBase))() From {(identifier, value)}
    End Sub
    Public Sub New(settings As List(Of (ItemType, ValueBase)))
        ' Stores the caller's list by reference, so later edits to it show through Settings.
        _settings = settings
    End Sub

    Private ReadOnly _settings As List(Of (ItemType, ValueBase))
    Public ReadOnly Property Settings As List(Of (ItemType, ValueBase))
        Get
            Return _settings
        End Get
    End Property
End Class
End Namespace
