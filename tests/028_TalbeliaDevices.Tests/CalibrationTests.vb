Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

''' <summary>
''' Checks the multi-sensor kV correction, which calibrations the converter keeps for a sensor
''' serial, which calibration the picker takes by default, and that the hidden flag survives
''' conversion.
''' </summary>
Public Class CalibrationTests

    ''' <summary>
    ''' Builds a version-2 correction in which only the name and the two kV coefficients are set, so
    ''' every other field keeps its default.
    ''' </summary>
    Private Shared Function Correction(kVLinear As Double, kVAdditive As Double) As MultisensorCorrectionVersion2
        Return New MultisensorCorrectionVersion2() With {.Name = "C", .kVLinearFactor = kVLinear, .kVAdditiveFactor = kVAdditive}
    End Function

    ''' <summary>
    ''' 80 kV with linear factor 1.02 and additive -0.5 gives 81.1 kV; the identity changes nothing.
    ''' </summary>
    <Fact>
    Public Sub CorrectionAppliesItsKvCoefficients()
        ' The second argument, 0.0025, is the HVL that the identity corrector must hand back
        ' unchanged from CorrectHVL.
        Dim corrector As New MultiSensorCorrector(Correction(1.02, -0.5), 0.0025)
        Dim identity As New MultiSensorCorrector(IdentityMultisensorCorrection.CreateIdentity(), 0.0025)

        ' Voltages are in volts: 80000 × 1.02 = 81600, and the additive −0.5 counts as kV, so
        ' 81600 − 500 = 81100. Comparing to six decimals absorbs the rounding of 1.02.
        Assert.Equal(81100.0, corrector.CorrectVoltage(80000.0), 6)
        ' Zero must stay zero, although applying the additive alone would give −500.
        Assert.Equal(0.0, corrector.CorrectVoltage(0.0))
        Assert.Equal(80000.0, identity.CorrectVoltage(80000.0))
        Assert.Equal(0.0025, identity.CorrectHVL())
    End Sub

    Private Shared Function Calibration(name As String, sensorSerial As String, modality As Modality, anode As AnodeFilterMaterial, filter As AnodeFilterMaterial) As KVStackCalibrationDTO
        Return New KVStackCalibrationDTO() With {.Name = name, .GroupName = "", .SensorSerial = sensorSerial, .DigitizerSerial = "*",
                                                 .Modality = modality, .AnodeMaterial = anode, .FilterMaterial = filter, .IssueDate = New Date(2020, 1, 1)}
    End Function

    <Fact>
    Public Sub ConverterKeepsTheCalibrationsOfTheSensorSerial()
        Dim mine = Calibration("Diagnostic", "AGMS-1", Modality.Diagnostic, AnodeFilterMaterial.W, AnodeFilterMaterial.Al)
        Dim other = Calibration("Mammo", "AGMS-2", Modality.Mammography, AnodeFilterMaterial.Mo, AnodeFilterMaterial.Mo)

        Dim picked = New MultisensorLicenseConverter().Filter({mine, other}, "AGMS-1", "D-9")

        Assert.Equal({mine}, picked.ToArray())
        ' An empty sensor serial keeps no calibration at all, not every one.
        Assert.Empty(New MultisensorLicenseConverter().Filter({mine, other}, "", "D-9"))
    End Sub

    <Fact>
    Public Sub PickerPrefersTheUncorrectedStandardDiagnosticCalibration()
        Dim mammo = New MultisensorCalibrationAndCorrection(KvStack("Mammo", Modality.Mammography, AnodeFilterMaterial.Mo, AnodeFilterMaterial.Mo))
        Dim corrected = New MultisensorCalibrationAndCorrection(KvStack("Diagnostic", Modality.Diagnostic, AnodeFilterMaterial.W, AnodeFilterMaterial.Al), Correction(1.1, 0))
        Dim diagnostic = New MultisensorCalibrationAndCorrection(KvStack("Diagnostic", Modality.Diagnostic, AnodeFilterMaterial.W, AnodeFilterMaterial.Al))

        ' Assert.Same compares by reference, so the picker must return the uncorrected diagnostic
        ' entry itself, not the equal-looking corrected one.
        Assert.Same(diagnostic, New StandardCalibrationPicker(New List(Of MultisensorCalibrationAndCorrection) From {mammo, corrected, diagnostic}).PickDefault())
        ' Without an uncorrected diagnostic entry, the uncorrected mammography entry wins over the
        ' corrected diagnostic one, so being uncorrected counts for more than the modality.
        Assert.Same(mammo, New StandardCalibrationPicker(New List(Of MultisensorCalibrationAndCorrection) From {corrected, mammo}).PickDefault())
    End Sub

    <Fact>
    Public Sub ConvertedCalibrationStaysHidden()
        Dim hidden = KvStack("Diagnostic", Modality.Diagnostic, AnodeFilterMaterial.W, AnodeFilterMaterial.Al)
        hidden.IsHidden = True

        ' Both the DTO conversion and the plain conversion must carry IsHidden over.
        Assert.True(KVStackCalibrationConverter.ConvertToDTO(hidden).IsHidden)
        Assert.True(KVStackCalibrationConverter.Convert(hidden).IsHidden)
    End Sub

    Private Shared Function KvStack(name As String, modality As Modality, anode As AnodeFilterMaterial, filter As AnodeFilterMaterial) As IKVStackCalibration
        ' Starts from the standard factory calibration, so the stacks in these tests differ only
        ' in the fields set below.
        Dim result = KVStackCalibrationFactory.CreateStandard()
        result.Name = name
        result.GroupName = ""
        result.Modality = modality
        result.AnodeMaterial = anode
        result.FilterMaterial = filter
        Return result
    End Function

End Class
