' Holds one kV-stack calibration as a data-contract object implementing IKVStackCalibration:
' header metadata, scalar fitting parameters, and seven-row coefficient tables. Callers reach
' table cells through the indexed properties, which select a CoeffRowDTO by row and then read or
' write its Col entry. The constructor must allocate every row object before any indexed access.
' When serializing, DataContractSerializer handles only the fields marked DataMember. It does not
' run New on deserialization, so those fields come from the stream, and OnDeserialized then
' replaces null header strings.
Imports System.Runtime.Serialization
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.MultiSensorCalibration
<DataContract(Namespace:="Talbelia.Devices")>
Public Class KVStackCalibrationDTO
    Implements IKVStackCalibration

    <DataMember>
    Private _r1LowkV() As CoeffRowDTO = New CoeffRowDTO(6) {}
    <DataMember>
    Private _r1HighkV() As CoeffRowDTO = New CoeffRowDTO(6) {}
    <DataMember>
    Private _r2LowkV() As CoeffRowDTO = New CoeffRowDTO(6) {}
    <DataMember>
    Private _r2Lowxf() As CoeffRowDTO = New CoeffRowDTO(6) {}
    <DataMember>
    Private _r2Highxf() As CoeffRowDTO = New CoeffRowDTO(6) {}
    <DataMember>
    Private _r2Norm As CoeffRowDTO

    <DataMember>
    Private _doseScaling() As CoeffRowDTO = New CoeffRowDTO(6) {}

    <DataMember>
    Private _hvl() As CoeffRowDTO = New CoeffRowDTO(6) {}

    Public Property BaseArray As Double(,) Implements IKVStackCalibration.BaseArray
    Public Property Name As String Implements IKVStackCalibration.Name
    Public Property GroupName As String Implements IKVStackCalibration.GroupName
    Public Property FilterMaterial As AnodeFilterMaterial Implements IKVStackCalibration.FilterMaterial
    Public Property AnodeMaterial As AnodeFilterMaterial Implements IKVStackCalibration.AnodeMaterial
    Public Property DigitizerSerial As String Implements IKVStackCalibration.DigitizerSerial
    Public Property EnableShowCalibration As Boolean Implements IKVStackCalibration.EnableShowCalibration
    Public Property IssueDate As Date Implements IKVStackCalibration.IssueDate
    Public Property Modality As Modality Implements IKVStackCalibration.Modality
    Public Property SensorSerial As String Implements IKVStackCalibration.SensorSerial
    Public Property Guid As Guid Implements IKVStackCalibration.Guid
    Public Property IsDefault As Boolean Implements IKVStackCalibration.IsDefault
    Public Property IsHidden As Boolean Implements IKVStackCalibration.IsHidden
    Public Property SensorGeneration As SensorGeneration Implements IKVStackCalibration.SensorGeneration

    ''' <summary>
    ''' These numeric parameters are plain storage: this class neither validates nor relates them.
    ''' For example, MinkV is never compared with MaxkV, nor MinmmAl with MaxmmAl.
    ''' </summary>
    Public Property FilterConverge As Double Implements IKVStackCalibration.FilterConverge
    Public Property Iterations As Double Implements IKVStackCalibration.Iterations
    Public Property kVConverge As Double Implements IKVStackCalibration.kVConverge
    Public Property MaxkV As Double Implements IKVStackCalibration.MaxkV
    Public Property MaxmmAl As Double Implements IKVStackCalibration.MaxmmAl
    Public Property MinkV As Double Implements IKVStackCalibration.MinkV
    Public Property MinmmAl As Double Implements IKVStackCalibration.MinmmAl
    Public Property NoiseThresholdAverageD1 As Double Implements IKVStackCalibration.NoiseThresholdAverageD1
    Public Property NoiseThresholdAverageD2 As Double Implements IKVStackCalibration.NoiseThresholdAverageD2
    Public Property NoiseThresholdAverageD3 As Double Implements IKVStackCalibration.NoiseThresholdAverageD3
    Public Property NoiseThresholdAverageD4 As Double Implements IKVStackCalibration.NoiseThresholdAverageD4
    Public Property NoiseThresholdSampleD1 As Double Implements IKVStackCalibration.NoiseThresholdSampleD1
    Public Property NoiseThresholdSampleD2 As Double Implements IKVStackCalibration.NoiseThresholdSampleD2
    Public Property NoiseThresholdSampleD3 As Double Implements IKVStackCalibration.NoiseThresholdSampleD3
    Public Property NoiseThresholdSampleD4 As Double Implements IKVStackCalibration.NoiseThresholdSampleD4
    Public Property OverrideMinR1Output As Double Implements IKVStackCalibration.OverrideMinR1Output
    Public Property OverrideSwitchFastkV As Double Implements IKVStackCalibration.OverrideSwitchFastkV
    Public Property PPVExp1 As Double Implements IKVStackCalibration.PPVExp1
    Public Property PPVExp2 As Double Implements IKVStackCalibration.PPVExp2
    Public Property PPVExp3 As Double Implements IKVStackCalibration.PPVExp3
    Public Property PPVMinkV1 As Double Implements IKVStackCalibration.PPVMinkV1
    Public Property PPVMinkV2 As Double Implements IKVStackCalibration.PPVMinkV2
    Public Property PPVMinkV3 As Double Implements IKVStackCalibration.PPVMinkV3
    Public Property ResetmmAl As Double Implements IKVStackCalibration.ResetmmAl
    Public Property ScaledMinR1Output As Double Implements IKVStackCalibration.ScaledMinR1Output
    Public Property StartkV As Double Implements IKVStackCalibration.StartkV
    Public Property StartmmAl As Double Implements IKVStackCalibration.StartmmAl
    Public Property SwitchFastkV As Double Implements IKVStackCalibration.SwitchFastkV
    Public Property SwitchSlowkV As Double Implements IKVStackCalibration.SwitchSlowkV
    Public Property ThickSwitch As Double Implements IKVStackCalibration.ThickSwitch

    ''' <summary>
    ''' Every indexed property follows this pattern: the row picks an element of the backing array,
    ''' then the column indexes that row's Col. A row outside 0 to 6 throws
    ''' IndexOutOfRangeException, while the column limits are set by CoeffRowDTO.
    ''' </summary>
    Public Property DoseScaling(row As Integer, col As Integer) As Double Implements IKVStackCalibration.DoseScaling
        Get
            Return _doseScaling(row).Col(col)
        End Get
        Set(value As Double)
            _doseScaling(row).Col(col) = value
        End Set
    End Property

    Public Property HVL(row As Integer, col As Integer) As Double Implements IKVStackCalibration.HVL
        Get
            Return _hvl(row).Col(col)
        End Get
        Set(value As Double)
            _hvl(row).Col(col) = value
        End Set
    End Property

    Public Property R1HighkV(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R1HighkV
        Get
            Return _r1HighkV(row).Col(col)
        End Get
        Set(value As Double)
            _r1HighkV(row).Col(col) = value
        End Set
    End Property

    Public Property R1LowkV(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R1LowkV
        Get
            Return _r1LowkV(row).Col(col)
        End Get
        Set(value As Double)
            _r1LowkV(row).Col(col) = value
        End Set
    End Property

    Public Property R2Highxf(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R2Highxf
        Get
            Return _r2Highxf(row).Col(col)
        End Get
        Set(value As Double)
            _r2Highxf(row).Col(col) = value
        End Set
    End Property

    Public Property R2LowkV(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R2LowkV
        Get
            Return _r2LowkV(row).Col(col)
        End Get
        Set(value As Double)
            _r2LowkV(row).Col(col) = value
        End Set
    End Property

    Public Property R2Lowxf(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R2Lowxf
        Get
            Return _r2Lowxf(row).Col(col)
        End Get
        Set(value As Double)
            _r2Lowxf(row).Col(col) = value
        End Set
    End Property


    ''' <summary>
    ''' Takes only a column because it indexes the single _r2Norm row, not a seven-row table.
    ''' </summary>
    Public Property R2Norm(col As Integer) As Double Implements IKVStackCalibration.R2Norm
        Get
            Return _r2Norm.Col(col)
        End Get
        Set(value As Double)
            _r2Norm.Col(col) = value
        End Set
    End Property

    ''' <summary>
    ''' GroupName comes first even though it is argument {4}. With GroupName "G1", Name "Cal",
    ''' Modality Mammo and both materials Rh, the result is "G1-Cal-Mammo-Rh-Rh". The enums format
    ''' by name.
    ''' </summary>
    Friend ReadOnly Property Fingerprint As String Implements IKVStackCalibration.Fingerprint
        Get
            Return String.Format("{4}-{0}-{1}-{2}-{3}", Name, Modality, AnodeMaterial, FilterMaterial, GroupName)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ' Each construction gets a new Guid, so two instances built from identical data still
        ' differ in Guid.
        Guid = System.Guid.NewGuid
        ' Every slot of all seven tables must be created here. The indexed properties dereference
        ' the slot directly, so an unfilled one would throw NullReferenceException.
        For i = 0 To 6
            _r1LowkV(i) = New CoeffRowDTO()
            _r1HighkV(i) = New CoeffRowDTO()
            _r2LowkV(i) = New CoeffRowDTO()
            _r2Lowxf(i) = New CoeffRowDTO()
            _r2Highxf(i) = New CoeffRowDTO()
            _doseScaling(i) = New CoeffRowDTO()
            _hvl(i) = New CoeffRowDTO()
        Next
        _r2Norm = New CoeffRowDTO
    End Sub

    Public Overrides Function ToString() As String
        ' Formatting uses the current culture, but every argument is a string or an enum, so the
        ' output does not vary with number or date settings.
        Return String.Format(Globalization.CultureInfo.CurrentCulture, "KVStackCalibration - Name: {0}, Sensor: {1}, Digitizer: {2}, {3}-{4}", Name, SensorSerial, DigitizerSerial, AnodeMaterial, FilterMaterial)
    End Function

    ' Set the default values for the header columns to prevent them from being 'null'
    <OnDeserialized>
    Private Sub OnDeserialized(context As StreamingContext)
        ' The If coalesce leaves any non-Nothing value untouched and replaces only Nothing. This
        ' runs after the serializer has filled the object, so callers need no null checks on these
        ' four strings.
        Name = If(Name, "")
        GroupName = If(GroupName, "")
        DigitizerSerial = If(DigitizerSerial, "")
        SensorSerial = If(SensorSerial, "")
    End Sub
End Class
End Namespace
