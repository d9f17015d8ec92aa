Imports System.Globalization
Imports System.Runtime.Serialization
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.MultiSensorCalibration

    ''' <summary>
    ''' A multi-sensor correction (licence payload MultisensorCorrectionFactors, template version 2):
    ''' quadratic, linear and additive factors for kV, dose and HVL, applied on top of the base
    ''' calibration that its Base* fields name.
    ''' </summary>
    <DataContract(Name:="MultisensorCorrectionFactors", Namespace:="https://s.Talbelia.com/AccuGold.Calibration.Correction/2.0/")>
    Public Class MultisensorCorrectionVersion2
        Implements IMultisensorCorrectionVersion2

        ''' <summary>
        ''' Name, GroupName, Modality, AnodeMaterial and FilterMaterial identify this correction
        ''' itself and feed Fingerprint; the Base* fields below identify the calibration it is
        ''' applied to.
        ''' </summary>
        <DataMember> Public Property Name As String Implements IMultisensorCorrectionVersion2.Name
        <DataMember> Public Property GroupName As String Implements IMultisensorCorrectionVersion2.GroupName
        <DataMember> Public Property Modality As Modality Implements IMultisensorCorrectionVersion2.Modality
        <DataMember> Public Property FilterMaterial As AnodeFilterMaterial Implements IMultisensorCorrectionVersion2.FilterMaterial
        <DataMember> Public Property AnodeMaterial As AnodeFilterMaterial Implements IMultisensorCorrectionVersion2.AnodeMaterial
        <DataMember> Public Property IssueDate As Date Implements IMultisensorCorrectionVersion2.IssueDate
        <DataMember> Public Property Guid As Guid Implements IMultisensorCorrectionVersion2.Guid
        <DataMember> Public Property IsDefault As Boolean Implements IMultisensorCorrectionVersion2.IsDefault
        <DataMember> Public Property TemplateVersion As Integer Implements IMultisensorCorrectionVersion2.TemplateVersion

        ''' <summary>
        ''' These five are what MatchesCalibration compares against a calibration header, and all
        ''' five must be equal for the correction to apply.
        ''' </summary>
        <DataMember> Public Property BaseCalibrationName As String Implements IMultisensorCorrectionVersion2.BaseCalibrationName
        <DataMember> Public Property BaseGroupName As String Implements IMultisensorCorrectionVersion2.BaseGroupName
        <DataMember> Public Property BaseFilterMaterial As AnodeFilterMaterial Implements IMultisensorCorrectionVersion2.BaseFilterMaterial
        <DataMember> Public Property BaseAnodeMaterial As AnodeFilterMaterial Implements IMultisensorCorrectionVersion2.BaseAnodeMaterial
        <DataMember> Public Property BaseModality As Modality Implements IMultisensorCorrectionVersion2.BaseModality

        ''' <summary>
        ''' Each of kV, dose and HVL has a quadratic, linear and additive factor; quadratic 0,
        ''' linear 1 and additive 0 leave that quantity unchanged, which is what the Is*Identity
        ''' checks test.
        ''' </summary>
        <DataMember> Public Property kVQuadraticFactor As Double Implements IMultisensorCorrectionVersion2.kVQuadraticFactor
        ''' <summary>
        ''' The 1.0 initializer applies to objects built with New; DataContractSerializer does not
        ''' run initializers, so a payload that omits a linear factor reads back as 0.
        ''' </summary>
        <DataMember> Public Property kVLinearFactor As Double = 1.0 Implements IMultisensorCorrectionVersion2.kVLinearFactor
        <DataMember> Public Property kVAdditiveFactor As Double Implements IMultisensorCorrectionVersion2.kVAdditiveFactor
        <DataMember> Public Property DoseQuadraticFactor As Double Implements IMultisensorCorrectionVersion2.DoseQuadraticFactor
        <DataMember> Public Property DoseLinearFactor As Double = 1.0 Implements IMultisensorCorrectionVersion2.DoseLinearFactor
        <DataMember> Public Property DoseAdditiveFactor As Double Implements IMultisensorCorrectionVersion2.DoseAdditiveFactor
        <DataMember> Public Property HVLQuadraticFactor As Double Implements IMultisensorCorrectionVersion2.HVLQuadraticFactor
        <DataMember> Public Property HVLLinearFactor As Double = 1.0 Implements IMultisensorCorrectionVersion2.HVLLinearFactor
        <DataMember> Public Property HVLAdditiveFactor As Double Implements IMultisensorCorrectionVersion2.HVLAdditiveFactor

        ''' <summary>
        ''' Group, name, modality, anode and filter, as KVStackCalibrationDTO builds its own.
        ''' </summary>
        Public ReadOnly Property Fingerprint As String Implements IMultisensorCorrectionVersion2.Fingerprint
            Get
                ' Group comes first, then name, modality, anode and filter, with enums written by
                ' name: GroupName "G", Name "N", Modality Mammo, anode A and filter F give
                ' "G-N-Mammo-A-F".
                Return String.Format("{4}-{0}-{1}-{2}-{3}", Name, Modality, AnodeMaterial, FilterMaterial, GroupName)
            End Get
        End Property

        Public ReadOnly Property IsIdentity As Boolean Implements IMultisensorCorrectionVersion2.IsIdentity
            Get
                ' True only when all three quantities are neutral; AndAlso stops at the first
                ' quantity that is not.
                Return IsVoltageIdentity() AndAlso IsDoseIdentity() AndAlso IsHvlIdentity()
            End Get
        End Property

        Public Function IsVoltageIdentity() As Boolean Implements IMultisensorCorrectionVersion2.IsVoltageIdentity
            ' The comparison is exact floating-point equality, so a linear factor of 0.9999999
            ' counts as a real correction.
            Return kVQuadraticFactor = 0.0 AndAlso kVLinearFactor = 1.0 AndAlso kVAdditiveFactor = 0.0
        End Function

        Public Function IsDoseIdentity() As Boolean Implements IMultisensorCorrectionVersion2.IsDoseIdentity
            Return DoseQuadraticFactor = 0.0 AndAlso DoseLinearFactor = 1.0 AndAlso DoseAdditiveFactor = 0.0
        End Function

        Public Function IsHvlIdentity() As Boolean Implements IMultisensorCorrectionVersion2.IsHvlIdentity
            Return HVLQuadraticFactor = 0.0 AndAlso HVLLinearFactor = 1.0 AndAlso HVLAdditiveFactor = 0.0
        End Function

        ''' <summary>
        ''' A correction applies to the calibration its base name, group, modality, anode and filter
        ''' name.
        ''' </summary>
        Public Function MatchesCalibration(calibration As IMultisensorCalibrationHeaderVersion1) As Boolean Implements IMultisensorCorrectionVersion2.MatchesCalibration
            ' The calibration must not be Nothing. VB string '=' treats Nothing and an empty
            ' string as equal, so a missing base name matches an empty calibration name.
            Return BaseCalibrationName = calibration.Name AndAlso
                   BaseGroupName = calibration.GroupName AndAlso
                   BaseModality = calibration.Modality AndAlso
                   BaseAnodeMaterial = calibration.AnodeMaterial AndAlso
                   BaseFilterMaterial = calibration.FilterMaterial
        End Function

        ''' <summary>
        ''' This shows the correction's own anode and filter, not the Base ones that
        ''' MatchesCalibration uses.
        ''' </summary>
        Public Overrides Function ToString() As String Implements IMultisensorCorrectionVersion2.ToString
            Return String.Format(CultureInfo.CurrentCulture, "MultisensorCorrection - Name: {0}, Base: {1}, {2}-{3}",
                                 Name, BaseCalibrationName, AnodeMaterial, FilterMaterial)
        End Function

    End Class

End Namespace
