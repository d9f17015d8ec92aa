' Turns the calibration list sent by the unit into YukonCalibration objects and selects the active
' one. Convert looks up the nested dictionary stored under "MsCalibrations" and converts it to raw
' results. It treats each entry's value as a further nested dictionary of string fields.
' FilterForSelectedCalibrationAndConvert then matches the "MsCalId" setting against the list
' Convert produced.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts

Public NotInheritable Class YukonCalibrationsConverter

    ''' <summary>
    ''' Public because the same key names the Id field inside each calibration and also the selected
    ''' calibration in the settings dictionary.
    ''' </summary>
    Public Const IdIdentifier As String = "MsCalId"

    Private Const CalibrationsIdentifier As String = "MsCalibrations"

    Private Const NameIdentifier As String = "MsCalName"
    Private Const GroupNameIdentifier As String = "MsCalGroupName"
    Private Const AnodeIdentifier As String = "MsCalAnode"
    Private Const FilterIdentifier As String = "MsCalFilter"
    Private Const ModalityIdentifier As String = "MsCalModality"
    Private Const LabelIdentifier As String = "MsCalLabel"
    Private Const SensorTypeIdentifier As String = "MsCalSensorType"

    Private Sub New()

    End Sub

    Public Shared Function Convert(ByVal descriptors As YukonDataDictionary) As ReadOnlyCollection(Of YukonCalibration)
        If (descriptors Is Nothing) Then
            Throw New ArgumentNullException(NameOf(descriptors))
        End If

        Dim calibrations As New List(Of YukonCalibration)

        ' If the key is absent, an empty read-only collection is returned rather than Nothing.
        If descriptors.ContainsKey(CalibrationsIdentifier) Then
            Dim calibrationsConverter As New YukonDataToRawResultsConverter()
            ' CType throws if the value stored under the calibrations key is not a
            ' YukonDataDictionary.
            Dim result = calibrationsConverter.Convert(CType(descriptors(CalibrationsIdentifier), YukonDataDictionary))

            ' Each entry's own key is ignored; only its value becomes a calibration. The list
            ' keeps the order in which the result dictionary enumerates.
            For Each calibrationKeyValuePair In result
                Dim calibration = ConvertCalibration(calibrationKeyValuePair.Value)
                calibrations.Add(calibration)

            Next
        End If

        Return calibrations.AsReadOnly()
    End Function



    Private Shared Function ConvertCalibration(raw As MeasurementRawResult) As YukonCalibration
        ' This cast throws if an entry's value was not a nested dictionary, for example a plain
        ' string.
        Dim calibrationData As ReadOnlyRawResultDictionary = CType(raw.Result, ReadOnlyRawResultDictionary)

        Dim rawCalibration As New RawCalibration With {
            .MSCalName = GetValue(calibrationData, NameIdentifier),
            .MSCalGroupName = GetValue(calibrationData, GroupNameIdentifier),
            .MSCalId = GetValue(calibrationData, IdIdentifier),
            .MSCalAnode = GetValue(calibrationData, AnodeIdentifier),
            .MSCalFilter = GetValue(calibrationData, FilterIdentifier),
            .MSCalModality = GetValue(calibrationData, ModalityIdentifier),
            .MSCalLabel = GetValue(calibrationData, LabelIdentifier),
            .MSCalSensorType = GetValue(calibrationData, SensorTypeIdentifier)
        }

        Return New YukonCalibration(rawCalibration)

    End Function

    ''' <summary>
    ''' An absent field becomes an empty string, so YukonCalibration's label building sees "" rather
    ''' than Nothing. CStr also turns non-string values, such as an Int32, into text.
    ''' </summary>
    Private Shared Function GetValue(ByVal elementItems As ReadOnlyRawResultDictionary, ByVal identifier As String) As String
        If (elementItems.ContainsKey(identifier)) Then
            Return CStr(elementItems(identifier).Result)
        End If
        Return String.Empty
    End Function

    Public Shared Function FilterForSelectedCalibrationAndConvert(
            settings As YukonDataDictionary,
            calibrations As IEnumerable(Of YukonCalibration)
        ) As YukonCalibration

        If (settings Is Nothing) Then
            Throw New ArgumentNullException(NameOf(settings))
        End If
        If (calibrations Is Nothing) Then
            Throw New ArgumentNullException(NameOf(calibrations))
        End If

        Dim resultCalibration As YukonCalibration = Nothing

        ' With no id setting, or no matching calibration, the result is Nothing. If several
        ' calibrations share an Id, the first one wins. The setting is compared through CStr, so a
        ' numeric setting matches by its string form.
        If (settings.ContainsKey(IdIdentifier)) Then
            Dim id = settings(IdIdentifier)

            For Each calibration As YukonCalibration In calibrations

                If (calibration.Id = CStr(id)) Then
                    resultCalibration = calibration
                    Exit For
                End If
            Next
        End If

        Return resultCalibration
    End Function
End Class
