' Turns a RawCalibration into an immutable calibration whose display strings are worked out once
' in the constructor. The anode/filter combination comes from the modality, anode and filter, the
' label adds the name unless it is empty or a generic default, and the grouped label prefixes the
' group name.
Imports Talbelia.Astatine.Klondike

Namespace Klondike
Public Class KlondikeCalibration
    Private ReadOnly _groupName As String
    Private ReadOnly _label As String
    Private ReadOnly _name As String
    Private ReadOnly _serial As String
    Private ReadOnly _anode As String
    Private ReadOnly _filter As String
    Private ReadOnly _modality As String
    Private ReadOnly _sensorType As String
    Private ReadOnly _id As String
    Private ReadOnly _afCombination As String
    Private ReadOnly _labelWithGroup As String

    Public ReadOnly Property Label As String
        Get
            Return _label
        End Get
    End Property

    ' Name as set by the nugget.
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Serial As String
        Get
            Return _serial
        End Get
    End Property

    Public ReadOnly Property Anode As String
        Get
            Return _anode
        End Get
    End Property

    Public ReadOnly Property Filter As String
        Get
            Return _filter
        End Get
    End Property

    Public ReadOnly Property Modality As String
        Get
            Return _modality
        End Get
    End Property

    Public ReadOnly Property SensorType As String
        Get
            Return _sensorType
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property AFCombination As String
        Get
            Return _afCombination
        End Get
    End Property

    Public ReadOnly Property GroupName As String
        Get
            Return _groupName
        End Get
    End Property

    Public ReadOnly Property LabelWithGroup As String
        Get
            Return _labelWithGroup
        End Get
    End Property

    Public Sub New(ByVal rawCalibration As RawCalibration)
        _anode = rawCalibration.MSCalAnode
        _filter = rawCalibration.MSCalFilter
        _id = rawCalibration.MSCalId
        _label = rawCalibration.MSCalLabel
        _modality = rawCalibration.MSCalModality
        _name = rawCalibration.MSCalName
        _serial = rawCalibration.MSSerial
        _sensorType = rawCalibration.MSCalSensorType
        _groupName = rawCalibration.MSCalGroupName

        ' The order matters: the combination reads the fields copied above, the label reads
        ' _afCombination, and the grouped label reads _label. The rebuilt label replaces the value
        ' copied from MSCalLabel.
        _afCombination = BuildAFCombination()
        _label = BuildLabel()
        _labelWithGroup = BuildLabelWithGroup()
    End Sub


    Private Function BuildLabel() As String
        Dim result As String = ""

        ' For example, combination W/Rh with name Mine gives W/Rh (Mine), while the name Standard,
        ' General or Diagnostic gives just W/Rh.
        If String.IsNullOrEmpty(_name) OrElse IsEvilDefaultName() Then
            result = _afCombination
        Else
            result = String.Format("{0} ({1})", _afCombination, _name)
        End If

        Return result
    End Function

    Private Function IsEvilDefaultName() As Boolean
        Return (_name = "Standard" OrElse _name = "General" OrElse _name = "Diagnostic")
    End Function

    Private Function BuildAFCombination() As String
        Dim result As String = ""

        ' Traced: General or Diagnostic with anode W and filter Al gives Diagnostic; Diagnostic
        ' with Mo and Mo gives Diagnostic Mo/Mo; CT gives CT whatever the anode and filter; any
        ' other modality with W and Rh gives W/Rh.
        If IsDefaultDiagnostic() Then
            result = "Diagnostic"

        ElseIf Modality = "General" OrElse Modality = "Diagnostic" Then
            result = "Diagnostic " & CombinedAnodeFilterString()

        ElseIf Modality = "CT" Then
            result = "CT"
        Else
            result = CombinedAnodeFilterString()
        End If

        Return result
    End Function

    Private Function BuildLabelWithGroup() As String
        Dim result As String = ""

        ' A group G1 with label W/Rh (Mine) gives G1 - W/Rh (Mine).
        If String.IsNullOrEmpty(_groupName) Then
            result = _label
        Else
            result = String.Format("{0} - {1}", _groupName, _label)
        End If

        Return result
    End Function

    Private Function CombinedAnodeFilterString() As String
        Return _anode & "/" & _filter
    End Function


    Private Function IsDefaultDiagnostic() As Boolean

        ' General and Diagnostic are treated alike here and in BuildAFCombination, so the W/Al
        ' default applies to either.
        If Modality = "Diagnostic" OrElse Modality = "General" Then
            If Anode = "W" Then
                If Filter = "Al" Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function


    ''' <summary>
    ''' Each call builds a new instance from a fresh RawCalibration, so its display strings go
    ''' through the same derivation as any other calibration.
    ''' </summary>
    Public Shared Function Empty() As KlondikeCalibration
        Return New KlondikeCalibration(New RawCalibration())
    End Function
End Class
End Namespace
