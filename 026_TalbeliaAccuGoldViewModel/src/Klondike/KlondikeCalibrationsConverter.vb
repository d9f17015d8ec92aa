' Turns the calibration descriptors reported by a Klondike device into read-only
' KlondikeCalibration objects, and picks the one that a settings dictionary refers to. Convert
' takes the nested dictionary stored under the calibrations key and runs it through
' KlondikeDataToRawResultsConverter. It then builds one calibration per raw entry from that
' entry's string fields. FilterForSelectedCalibrationAndConvert matches the id held in settings
' against a list such as the one Convert returns. The private constructor means the class is only
' used through its Shared methods.
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports System.Collections.ObjectModel

Namespace Klondike
    Public NotInheritable Class KlondikeCalibrationsConverter

#Region "Constants"

        ''' <summary>
        ''' Keys of the device's calibration data. The calibrations key holds a nested dictionary,
        ''' and the other keys name fields inside each entry; the id key is also read from settings.
        ''' </summary>
        Private Const CalibrationsIdentifier As String = "MsCalibrations"
        Private Const NameIdentifier As String = "MsCalName"
        Private Const GroupNameIdentifier As String = "MsCalGroupName"
        Private Const IdIdentifier As String = "MsCalId"
        Private Const AnodeIdentifier As String = "MsCalAnode"
        Private Const FilterIdentifier As String = "MsCalFilter"
        Private Const ModalityIdentifier As String = "MsCalModality"
        Private Const LabelIdentifier As String = "MsCalLabel"
        Private Const SensorTypeIdentifier As String = "MsCalSensorType"

#End Region

#Region "Constructor"

        Private Sub New()
        End Sub

#End Region

#Region "Public Methods"

        Public Shared Function Convert(descriptors As KlondikeDataDictionary) As ReadOnlyCollection(Of KlondikeCalibration)
            If descriptors Is Nothing Then Throw New ArgumentNullException(NameOf(descriptors))
            Dim _calibrations As List(Of KlondikeCalibration) = New List(Of KlondikeCalibration)

            ' A missing calibrations key is not an error; the result is then an empty collection.
            If descriptors.ContainsKey(CalibrationsIdentifier) Then
                Dim _converter As KlondikeDataToRawResultsConverter = New KlondikeDataToRawResultsConverter()

                ' DirectCast throws InvalidCastException if this entry is not itself a
                ' KlondikeDataDictionary.
                Dim _rawCalibrationDictionary As ReadOnlyRawResultDictionary = _converter.Convert(DirectCast(descriptors.Item(CalibrationsIdentifier), KlondikeDataDictionary))

                ' Produces one calibration per raw entry, in the raw dictionary's enumeration
                ' order; the entry keys themselves are not used.
                For Each _item As KeyValuePair(Of String, MeasurementRawResult) In _rawCalibrationDictionary
                    _calibrations.Add(ConvertCalibration(_item.Value))
                Next
            End If

            Return _calibrations.AsReadOnly()
        End Function

        Public Shared Function FilterForSelectedCalibrationAndConvert(settings As KlondikeDataDictionary, calibrations As IEnumerable(Of KlondikeCalibration)) As KlondikeCalibration
            If settings Is Nothing Then Throw New ArgumentNullException(NameOf(settings))
            If calibrations Is Nothing Then Throw New ArgumentNullException(NameOf(calibrations))

            Dim _selectedCalibration As KlondikeCalibration = Nothing

            ' The result is Nothing when settings has no id or when no calibration's Id equals it.
            ' If several calibrations share the id, the first match wins.
            If settings.ContainsKey(IdIdentifier) Then
                Dim _rawId As Object = settings.Item(IdIdentifier)

                For Each _calibration As KlondikeCalibration In calibrations
                    If _calibration.Id = CStr(_rawId) Then
                        _selectedCalibration = _calibration
                        Exit For
                    End If
                Next
            End If

            Return _selectedCalibration
        End Function

#End Region

#Region "Private Methods"

        Private Shared Function ConvertCalibration(raw As MeasurementRawResult) As KlondikeCalibration
            ' Each calibration entry's Result must itself be a ReadOnlyRawResultDictionary of
            ' fields, otherwise CType throws.
            Dim _elementItems As ReadOnlyRawResultDictionary = CType(raw.Result, ReadOnlyRawResultDictionary)
            Dim _raw As RawCalibration = New RawCalibration() With {
                .MSCalName = GetValue(_elementItems, NameIdentifier),
                .MSCalGroupName = GetValue(_elementItems, GroupNameIdentifier),
                .MSCalId = GetValue(_elementItems, IdIdentifier),
                .MSCalAnode = GetValue(_elementItems, AnodeIdentifier),
                .MSCalFilter = GetValue(_elementItems, FilterIdentifier),
                .MSCalModality = GetValue(_elementItems, ModalityIdentifier),
                .MSCalLabel = GetValue(_elementItems, LabelIdentifier),
                .MSCalSensorType = GetValue(_elementItems, SensorTypeIdentifier)}
            Return New KlondikeCalibration(_raw)
        End Function

        ''' <summary>
        ''' An absent field becomes an empty string. A present field is converted with CStr, which
        ''' throws if its Result cannot be converted to a string.
        ''' </summary>
        Private Shared Function GetValue(elementItems As ReadOnlyRawResultDictionary, identifier As String) As String
            If (elementItems.ContainsKey(identifier)) Then
                Return CStr(elementItems.Item(identifier).Result)
            Else
                Return String.Empty
            End If
        End Function

#End Region

    End Class
End Namespace
