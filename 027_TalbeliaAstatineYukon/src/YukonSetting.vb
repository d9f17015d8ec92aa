' Holds one setting as an ItemType identifier, the list of values it may take and, optionally, the
' selected value. All three are fixed by the constructors and exposed read-only.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

Public Class YukonSetting
    Private ReadOnly _identifier As ItemType
    Private ReadOnly _cases As List(Of Values.ValueBase)
    Private ReadOnly _selectedCase As Values.ValueBase

    Public ReadOnly Property Identifier As ItemType
        Get
            Return _identifier
        End Get
    End Property

    Public ReadOnly Property Cases As List(Of Values.ValueBase)
        Get
            Return _cases
        End Get
    End Property

    Public ReadOnly Property SelectedCase As Values.ValueBase
        Get
            Return _selectedCase
        End Get
    End Property

    ''' <summary>
    ''' Leaves SelectedCase as Nothing. The list is stored by reference, so later changes to it show
    ''' through Cases.
    ''' </summary>
    Public Sub New(identifier As ItemType, cases As List(Of Values.ValueBase))
        _identifier = identifier
        _cases = cases
    End Sub

    Public Sub New(identifier As ItemType, cases As List(Of Values.ValueBase), selectedCase As Values.ValueBase)
        Me.New(identifier, cases)
        _selectedCase = selectedCase
    End Sub

End Class
