Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.Journal
Imports Talbelia.Devices.AccuGold


''' <summary>
''' Builds the header rows of a session log. Rows built from the same triples line up only if each
''' uses the same column rule.
''' </summary>
Public Class SessionHeaderStringFormatter
    Private ReadOnly _separateUnit As Boolean
    Public Sub New(separateUnit As Boolean)
        ' When true, each item that has a unit takes an extra column, so the item and sensor rows
        ' add a blank cell after it.
        _separateUnit = separateUnit
    End Sub


    Public Function BuildItemTypeRow(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of Object)
        If triples Is Nothing Then Throw New ArgumentNullException("triples")

        Dim result As New List(Of Object)

        For Each triple In triples
            result.Add(triple.ItemType.LabelResource.Label)
            'The TextItem class has returns usually an Empty unit, but may sometimes, in History View, give a unit if an exceptional value (eg "cal" or ">"+scaling factor) was seen (so as to decode the little Real field it uses to store measurement on DAC), hence the test.
            If (IsUnitColumnAvailable(triple.ItemType)) Then
                ' Blank cell that keeps this row aligned with the unit column.
                result.Add("")
            End If
        Next

        Return result
    End Function

    Public Function BuildSensorTypeRow(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of Object)
        If triples Is Nothing Then Throw New ArgumentNullException("triples")

        Dim result As New List(Of Object)

        For Each triple In triples
            result.Add(triple.SensorType.LabelResource.LabelShort)
            'The TextItem class has returns usually an Empty unit, but may sometimes, in History View, give a unit if an exceptional value (eg "cal" or ">"+scaling factor) was seen (so as to decode the little Real field it uses to store measurement on DAC), hence the test.
            If (IsUnitColumnAvailable(triple.ItemType)) Then
                result.Add("")
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Always one cell per triple, whatever the separateUnit setting.
    ''' </summary>
    Public Shared Function BuildUnitRow(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of Object)
        If triples Is Nothing Then Throw New ArgumentNullException("triples")


        Dim result As New List(Of Object)

        Dim unitConv As New Obdedex.MeasurementFramework.Converters.ItemTypeToUnitConverter()

        For Each triple In triples
            If (HasUnit(triple.ItemType)) Then
                Dim unit = unitConv.Convert(triple.ItemType, Nothing, Obdedex.MeasurementFramework.Formats.ListFormatFactory.ListFormats, Nothing)
                result.Add(unit)
            Else
                ' Items without a unit still get a cell, so the columns stay in step with the
                ' triples.
                result.Add("")
            End If
        Next

        Return result
    End Function

    Private Function IsUnitColumnAvailable(itemType As ItemType) As Boolean
        Return _separateUnit AndAlso HasUnit(itemType)
    End Function

    Private Shared Function HasUnit(itemType As ItemType) As Boolean
        ' Item types missing from the standard dictionary count as having no unit rather than
        ' raising an error.
        If Not (Definitions.ItemTypeUnitAndValueDefinitionDictionary.Standard.ContainsKey(itemType)) Then Return False

        Dim unit As AtomUnit = Definitions.ItemTypeUnitAndValueDefinitionDictionary.Standard(itemType).Item2 'The TextItem class has returns usually an Empty unit, but may sometimes, in History View, give a unit if an exceptional value (eg "cal" or ">"+scaling factor) was seen (so as to decode the little Real field it uses to store measurement on DAC), hence the test.
        Return Not Units.StandardUnits.Empty.Equals(unit)
    End Function
End Class
