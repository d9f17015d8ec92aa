' Bundles one setting: the item it configures, the values it may take and, optionally, which of
' those values is chosen. All three are fixed at construction and exposed read-only. The list is
' kept as the same reference that was passed in.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Klondike
''' <summary>
''' Holds individual settings items applicable for Klondike.
''' </summary>
Public Class KlondikeSetting
    Private _identifier As ItemType
    Private _cases As List(Of ValueBase)
    Private _selectedCase As ValueBase

    Public ReadOnly Property Identifier() As ItemType
        Get
            Return _identifier
        End Get
    End Property

    Public ReadOnly Property Cases As List(Of ValueBase)
        Get
            Return _cases
        End Get
    End Property

    Public ReadOnly Property SelectedCase As ValueBase
        Get
            Return _selectedCase
        End Get
    End Property

    ''' <summary>
    ''' Leaves SelectedCase as Nothing, for settings that are offered without a current choice.
    ''' </summary>
    Public Sub New(ByVal identifier As ItemType, ByVal cases As List(Of ValueBase))
        _identifier = identifier
        _cases = cases
    End Sub

    Public Sub New(ByVal identifier As ItemType, ByVal cases As List(Of ValueBase), ByVal selectedCase As ValueBase)
        Me.New(identifier, cases)
        Me._selectedCase = selectedCase
    End Sub

End Class

End Namespace
