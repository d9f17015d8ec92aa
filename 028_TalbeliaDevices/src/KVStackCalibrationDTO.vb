' Serializable store for a kV stack calibration. It implements the calibration interface and the
' multi-sensor header interface. The scalar tuning values are auto-properties. The coefficient
' tables are arrays of seven CoeffRowDTO rows, plus a single R2Norm row, that the two-index
' properties read and write by row and column. Only members marked DataMember take part in
' data-contract serialization, so the header properties (name, materials, serials, date, modality,
' Guid, default flag) are not written by it.
Imports System.Runtime.Serialization
Imports System.Globalization

<DataContractAttribute(Namespace:="Talbelia.Devices")> _
Public Class KVStackCalibrationDTO
    Implements IKVStackCalibration

    Implements MultiSensorCalibrationHeader

    ''' <summary>
    ''' Joins name, modality, anode and filter with dashes. For example, Name "Std" with Modality
    ''' Mammo and both materials Al gives "Std-Mammo-Al-Al". Serials and Guid are not part of it, so
    ''' calibrations that differ only in those produce the same string.
    ''' </summary>
    Friend ReadOnly Property Fingerprint As String
        Get
            Return String.Format("{0}-{1}-{2}-{3}", Name, Modality.ToString, AnodeMaterial.ToString, FilterMaterial.ToString)
        End Get
    End Property

    ''' <summary>
    ''' Each table array is declared with upper bound 6, so it has rows 0 to 6. Every slot is filled
    ''' here so the indexed properties never meet a Nothing row on a newly built instance.
    ''' </summary>
    Public Sub New()
        For i As Integer = 0 To 6
            _r1LowkV(i) = New CoeffRowDTO()
            _r1HighkV(i) = New CoeffRowDTO()
            _r2LowkV(i) = New CoeffRowDTO()
            _r2Lowxf(i) = New CoeffRowDTO()
            _r2Highxf(i) = New CoeffRowDTO()
            _doseScaling(i) = New CoeffRowDTO()
            _hvl(i) = New CoeffRowDTO()
        Next
        ' R2Norm is a single row rather than an array, so it gets one instance.
        _r2Norm = New CoeffRowDTO()
    End Sub

    Public Overrides Function ToString() As String
        ' Formatted with the current culture for display, unlike Fingerprint. The serials appear
        ' here but not in Fingerprint.
        Return String.Format(CultureInfo.CurrentCulture, "KVStackCalibration - Name: {0}, Sensor: {1}, Digitizer: {2}, {3}-{4}", Name, SensorSerial, DigitizerSerial, AnodeMaterial, FilterMaterial)

    End Function

    Public Property Name As String Implements MultiSensorCalibrationHeader.Name
    Public Property FilterMaterial As AnodeFilterMaterial Implements MultiSensorCalibrationHeader.FilterMaterial
    Public Property AnodeMaterial As AnodeFilterMaterial Implements MultiSensorCalibrationHeader.AnodeMaterial
    Public Property DigitizerSerial As String Implements MultiSensorCalibrationHeader.DigitizerSerial
    ''' <summary>
    ''' EnableShowCalibration is the first property with DataMember; the header properties above it
    ''' are left out of serialization.
    ''' </summary>
    <DataMember()> _
    Public Property EnableShowCalibration As Boolean Implements IKVStackCalibration.EnableShowCalibration
    Public Property IssueDate As Date Implements MultiSensorCalibrationHeader.IssueDate
    Public Property Modality As Modality Implements MultiSensorCalibrationHeader.Modality
    Public Property SensorSerial As String Implements MultiSensorCalibrationHeader.SensorSerial
    Public Property Guid As Guid Implements MultiSensorCalibrationHeader.Guid
    Public Property IsDefault As Boolean Implements MultiSensorCalibrationHeader.IsDefault
    <DataMember()> Public Property IsHidden As Boolean Implements IKVStackCalibration.IsHidden
    <DataMember()> Public Property SensorGeneration As SensorGeneration Implements IKVStackCalibration.SensorGeneration
    <DataMember()> Public Property FilterConverge As Double Implements IKVStackCalibration.FilterConverge
    <DataMember()> Public Property Iterations As Double Implements IKVStackCalibration.Iterations
    <DataMember()> Public Property kVConverge As Double Implements IKVStackCalibration.kVConverge
    <DataMember()> Public Property MaxkV As Double Implements IKVStackCalibration.MaxkV
    <DataMember()> Public Property MaxmmAl As Double Implements IKVStackCalibration.MaxmmAl
    <DataMember()> Public Property MinkV As Double Implements IKVStackCalibration.MinkV
    <DataMember()> Public Property MinmmAl As Double Implements IKVStackCalibration.MinmmAl
    <DataMember()> Public Property NoiseThresholdAverageD1 As Double Implements IKVStackCalibration.NoiseThresholdAverageD1
    <DataMember()> Public Property NoiseThresholdAverageD2 As Double Implements IKVStackCalibration.NoiseThresholdAverageD2
    <DataMember()> Public Property NoiseThresholdAverageD3 As Double Implements IKVStackCalibration.NoiseThresholdAverageD3
    <DataMember()> Public Property NoiseThresholdAverageD4 As Double Implements IKVStackCalibration.NoiseThresholdAverageD4
    <DataMember()> Public Property NoiseThresholdSampleD1 As Double Implements IKVStackCalibration.NoiseThresholdSampleD1
    <DataMember()> Public Property NoiseThresholdSampleD2 As Double Implements IKVStackCalibration.NoiseThresholdSampleD2
    <DataMember()> Public Property NoiseThresholdSampleD3 As Double Implements IKVStackCalibration.NoiseThresholdSampleD3
    <DataMember()> Public Property NoiseThresholdSampleD4 As Double Implements IKVStackCalibration.NoiseThresholdSampleD4
    <DataMember()> Public Property OverrideMinR1Output As Double Implements IKVStackCalibration.OverrideMinR1Output
    <DataMember()> Public Property OverrideSwitchFastkV As Double Implements IKVStackCalibration.OverrideSwitchFastkV
    <DataMember()> Public Property PPVExp1 As Double Implements IKVStackCalibration.PPVExp1
    <DataMember()> Public Property PPVExp2 As Double Implements IKVStackCalibration.PPVExp2
    <DataMember()> Public Property PPVExp3 As Double Implements IKVStackCalibration.PPVExp3
    <DataMember()> Public Property PPVMinkV1 As Double Implements IKVStackCalibration.PPVMinkV1
    <DataMember()> Public Property PPVMinkV2 As Double Implements IKVStackCalibration.PPVMinkV2
    <DataMember()> Public Property PPVMinkV3 As Double Implements IKVStackCalibration.PPVMinkV3
    <DataMember()> Public Property ResetmmAl As Double Implements IKVStackCalibration.ResetmmAl
    <DataMember()> Public Property ScaledMinR1Output As Double Implements IKVStackCalibration.ScaledMinR1Output
    <DataMember()> Public Property StartkV As Double Implements IKVStackCalibration.StartkV
    <DataMember()> Public Property StartmmAl As Double Implements IKVStackCalibration.StartmmAl
    <DataMember()> Public Property SwitchFastkV As Double Implements IKVStackCalibration.SwitchFastkV
    <DataMember()> Public Property SwitchSlowkV As Double Implements IKVStackCalibration.SwitchSlowkV
    <DataMember()> Public Property ThickSwitch As Double Implements IKVStackCalibration.ThickSwitch

#Region "2D-ROWS"

#Region "D1.Col0"
    ''' <summary>
    ''' Row selects one of the seven CoeffRowDTO entries and must be 0 to 6, or array indexing
    ''' throws. Col is passed straight to that row's Col.
    ''' </summary>
    Public Property DoseScaling(ByVal row As Integer, ByVal col As Integer) As Double Implements IKVStackCalibration.DoseScaling
        Get
            Return _doseScaling(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _doseScaling(row).Col(col) = value
        End Set
    End Property
    ''' <summary>
    ''' DataMember on the private array serializes the rows themselves. Deserialization fills this
    ''' field from the stream instead of from the constructor.
    ''' </summary>
    <DataMember()> _
    Private _doseScaling(6) As CoeffRowDTO
#End Region

#Region "D2.Col1, D2.Col2"
    ''' <summary>
    ''' Same row and column access pattern as DoseScaling, over its own seven-row table.
    ''' </summary>
    Public Property HVL(ByVal row As Integer, ByVal col As Integer) As Double Implements IKVStackCalibration.HVL
        Get
            Return _hvl(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _hvl(row).Col(col) = value
        End Set
    End Property
    <DataMember()> _
    Private _hvl(6) As CoeffRowDTO
#End Region

#Region "R1.Col1, R1.Col2"
    ''' <summary>
    ''' Indexes the high-kV R1 table. Row must be 0 to 6.
    ''' </summary>
    Public Property R1HighkV(ByVal row As Integer, ByVal col As Integer) As Double Implements IKVStackCalibration.R1HighkV
        Get
            Return _r1HighkV(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _r1HighkV(row).Col(col) = value
        End Set
    End Property
    <DataMember()>
    Private _r1HighkV(6) As CoeffRowDTO

    ''' <summary>
    ''' Same access as R1HighkV but over a separate table. It is reachable through this class, not
    ''' through the calibration interface.
    ''' </summary>
    Public Property R1LowkV(ByVal row As Integer, ByVal col As Integer) As Double
        Get
            Return _r1LowkV(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _r1LowkV(row).Col(col) = value
        End Set
    End Property
    <DataMember()>
    Private _r1LowkV(6) As CoeffRowDTO
#End Region

#Region "R2.Col1, R2.Col2"
    ''' <summary>
    ''' Each R2 table below is a separate seven-row array accessed the same way, so writes to one
    ''' never affect another.
    ''' </summary>
    Public Property R2Highxf(ByVal row As Integer, ByVal col As Integer) As Double Implements IKVStackCalibration.R2Highxf
        Get
            Return _r2Highxf(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _r2Highxf(row).Col(col) = value
        End Set
    End Property
    <DataMember()> _
    Private _r2Highxf(6) As CoeffRowDTO

    Public Property R2LowkV(ByVal row As Integer, ByVal col As Integer) As Double Implements IKVStackCalibration.R2LowkV
        Get
            Return _r2LowkV(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _r2LowkV(row).Col(col) = value
        End Set
    End Property
    <DataMember()> _
    Private _r2LowkV(6) As CoeffRowDTO

    Public Property R2Lowxf(ByVal row As Integer, ByVal col As Integer) As Double Implements IKVStackCalibration.R2Lowxf
        Get
            Return _r2Lowxf(row).Col(col)
        End Get
        Set(ByVal value As Double)
            _r2Lowxf(row).Col(col) = value
        End Set
    End Property
    <DataMember()> _
    Private _r2Lowxf(6) As CoeffRowDTO
#End Region

#Region "R2 Norm"
    ''' <summary>
    ''' Has only a column index because R2Norm holds a single CoeffRowDTO row.
    ''' </summary>
    Public Property R2Norm(ByVal col As Integer) As Double Implements IKVStackCalibration.R2Norm
        Get
            Return _r2Norm.Col(col)
        End Get
        Set(ByVal value As Double)
            _r2Norm.Col(col) = value
        End Set
    End Property
    ''' <summary>
    ''' Serialized like the row arrays. The constructor creates it so a new instance can be indexed
    ''' at once.
    ''' </summary>
    <DataMember()> _
    Private _r2Norm As CoeffRowDTO
#End Region

#End Region

End Class
