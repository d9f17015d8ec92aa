' Holds one sensor/digitizer correction: header data plus three sets of quadratic coefficients
' (quadratic, linear, additive), one set each for kV, dose and HVL. MultiSensorCorrector evaluates
' each set as q·x² + l·x + a on its own unit scale. Because the class carries DataContract, only
' members marked DataMember are written or read by DataContractSerializer. The header properties
' therefore do not survive a round trip. After reading, the OnDeserialized hook repairs
' coefficient sets that came back as all zero.
Imports System.Runtime.Serialization
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports Obdedex.LogWrapper

''' <summary>
''' Serialization is opt-in per member here, so adding a property without DataMember keeps it out of
''' stored files.
''' </summary>
<DataContract(Namespace:="Talbelia.Devices")>
Public Class MultiSensorCorrection
    Implements MultiSensorCalibrationHeader

#Disable Warning BC42105 ' Kind oder zurückgegebener Wert des Funktions- oder Eigenschaftenlinks impliziert eine Umwandlung von der Eigenschaft zur Anwendung.
#Disable Warning BC42106 ' Kind oder zurückgegebener Wert des Funktions- oder Eigenschaftenlinks impliziert eine Umwandlung von der Anwendung zur Laufzeit.

    Public Property Name As String Implements MultiSensorCalibrationHeader.Name

    Public Property IssueDate As DateTime Implements MultiSensorCalibrationHeader.IssueDate

    ''' <summary>
    ''' Starts as an empty string rather than Nothing on a new instance.
    ''' </summary>
    <DataMember>
    Public Property BaseCalibrationName As String = String.Empty

    Public Property SensorSerial As String Implements MultiSensorCalibrationHeader.SensorSerial

    Public Property DigitizerSerial As String Implements MultiSensorCalibrationHeader.DigitizerSerial

    Public Property Modality As Modality Implements MultiSensorCalibrationHeader.Modality

    Public Property FilterMaterial As AnodeFilterMaterial Implements MultiSensorCalibrationHeader.FilterMaterial

    Public Property AnodeMaterial As AnodeFilterMaterial Implements MultiSensorCalibrationHeader.AnodeMaterial

    Public Property Guid As Guid Implements MultiSensorCalibrationHeader.Guid

    Public Property IsDefault As Boolean Implements MultiSensorCalibrationHeader.IsDefault

    <DataMember>
    Public Property IsShowDoseOnlyEnabled As Boolean

    <DataMember>
    Public Property kVQuadraticFactor As Double

    ''' <summary>
    ''' A linear default of 1.0 with zero quadratic and additive terms makes a fresh instance an
    ''' identity correction, which MultiSensorCorrector detects and skips for waveforms.
    ''' </summary>
    <DataMember>
    Public Property kVLinearFactor As Double = 1.0

    <DataMember>
    Public Property kVAdditiveFactor As Double

    <DataMember>
    Public Property DoseQuadraticFactor As Double

    <DataMember>
    Public Property DoseLinearFactor As Double = 1.0

    <DataMember>
    Public Property DoseAdditiveFactor As Double

    <DataMember>
    Public Property HVLQuadraticFactor As Double

    <DataMember>
    Public Property HVLLinearFactor As Double = 1.0

    <DataMember>
    Public Property HVLAdditiveFactor As Double

#Enable Warning BC42106 ' Kind oder zurückgegebener Wert des Funktions- oder Eigenschaftenlinks impliziert eine Umwandlung von der Anwendung zur Laufzeit.
#Enable Warning BC42105 ' Kind oder zurückgegebener Wert des Funktions- oder Eigenschaftenlinks impliziert eine Umwandlung von der Eigenschaft zur Anwendung.

    Friend ReadOnly Property Fingerprint As String Implements MultiSensorCalibrationHeader.Fingerprint
        Get
            ' Combines Name, modality, anode, filter and the dose-only flag with hyphens. Serials,
            ' Guid and coefficients are left out, so two corrections differing only in those give
            ' the same fingerprint.
            Return String.Format("{0}-{1}-{2}-{3}-{4}", Name, Modality.ToString(),
                                 AnodeMaterial.ToString(), FilterMaterial.ToString(), IsShowDoseOnlyEnabled.ToString())
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Formats with the current culture, so the text varies by locale and is meant for display
        ' or logs.
        Return String.Format(CultureInfo.CurrentCulture, "MultiSensorCorrection - Name: {0}, Sensor: {1}, Digitizer: {2}, {3}-{4}",
                             Name, SensorSerial, DigitizerSerial, AnodeMaterial, FilterMaterial)
    End Function

    <OnDeserialized>
    Private Sub OnDeserialized(ByVal context As StreamingContext)
        ' DataContractSerializer does not run property initializers, so factors missing from the
        ' stored data read as 0.0. A set that is all zero would map every input to 0. For example,
        ' kV 0/0/0 becomes 0/1/0, and CorrectVoltage(50000) then returns 50000. A partially zero
        ' set is left unchanged.
        If kVAdditiveFactor = 0.0 AndAlso kVLinearFactor = 0.0 AndAlso kVQuadraticFactor = 0.0 Then
            kVLinearFactor = 1.0
        End If
        If DoseAdditiveFactor = 0.0 AndAlso DoseLinearFactor = 0.0 AndAlso DoseQuadraticFactor = 0.0 Then
            DoseLinearFactor = 1.0
        End If
        If HVLAdditiveFactor = 0.0 AndAlso HVLLinearFactor = 0.0 AndAlso HVLQuadraticFactor = 0.0 Then
            HVLLinearFactor = 1.0
        End If
    End Sub

End Class
