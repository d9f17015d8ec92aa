''' <summary>
''' Remembers, per sensor serial number, the identifier of the calibration entry last chosen for
''' that sensor, and finds it again in a given list of available entries. Update records the
''' identifier. ContainsSensorCalibration checks whether that entry is still available and should be
''' called before GetSensorCalibration, which throws when it is not.
''' </summary>
Public Class MultisensorCalibrationHistory
    Private ReadOnly _sensorCalibrations As New SensorCalibrationDictionary

    Public Sub Update(calibration As MultisensorCalibrationAndCorrection, sensorSerial As String)
        ' A null calibration leaves any stored choice unchanged; a repeated serial overwrites the
        ' earlier identifier.
        If calibration IsNot Nothing Then
            If _sensorCalibrations.ContainsKey(sensorSerial) Then
                _sensorCalibrations(sensorSerial) = calibration.Identifier
            Else
                _sensorCalibrations.Add(sensorSerial, calibration.Identifier)
            End If
        End If
    End Sub

    Public Function ContainsSensorCalibration(sensorSerial As String, calibrations As IEnumerable(Of MultisensorCalibrationAndCorrection)) As Boolean
        If Not _sensorCalibrations.ContainsKey(sensorSerial) Then
            Return False
        End If

        Dim identifier = _sensorCalibrations(sensorSerial)
        For Each calibration In calibrations
            If calibration.Identifier = identifier Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function GetSensorCalibration(sensorSerial As String, calibrations As IEnumerable(Of MultisensorCalibrationAndCorrection)) As MultisensorCalibrationAndCorrection
        ' An unknown serial throws KeyNotFoundException from the dictionary indexer here, and a
        ' stored identifier missing from calibrations throws the same below.
        Dim identifier = _sensorCalibrations(sensorSerial)
        For Each calibration In calibrations
            If calibration.Identifier = identifier Then
                Return calibration
            End If
        Next

        Throw New KeyNotFoundException()
    End Function

    Friend Class SensorCalibrationDictionary
        Inherits Dictionary(Of String, String)
    End Class
End Class
