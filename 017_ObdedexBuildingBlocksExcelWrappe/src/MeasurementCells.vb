''' <summary>
''' Groups the cell collections that make up one measurement export, each set once through the
''' constructor and read-only afterwards. No argument is checked, so any of them may be Nothing, and
''' only the references are fixed: the collections themselves can still change.
''' </summary>
Public Class MeasurementCells
    Public ReadOnly Property HeaderCells As ICellCollection
    Public ReadOnly Property ProfileCells As ICellCollection
    Public ReadOnly Property MeasurementBasicCells As ICellCollection
    Public ReadOnly Property MeasurementResultsCells As ICellCollection
    Public ReadOnly Property WaveHeaderCells As ICellCollection
    Public ReadOnly Property WaveCells As ICellCollection

    Public Sub New(ByVal headerCells As ICellCollection, ByVal profileCells As ICellCollection, ByVal measurementBasicCells As ICellCollection, ByVal measurementResultsCells As ICellCollection, ByVal waveHeaderCells As ICellCollection, ByVal waveCells As ICellCollection)
        Me.HeaderCells = headerCells
        Me.ProfileCells = profileCells
        Me.MeasurementBasicCells = measurementBasicCells
        Me.MeasurementResultsCells = measurementResultsCells
        Me.WaveHeaderCells = waveHeaderCells
        Me.WaveCells = waveCells
    End Sub
End Class
