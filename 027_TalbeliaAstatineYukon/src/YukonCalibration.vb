' Holds one calibration descriptor from the unit as read-only strings and derives three display
' texts from it. The constructor copies the raw fields first. It then builds the anode/filter
' combination, then the label from that combination and the name, then the grouped label from the
' label. Each build step reads the field set by the one before, so the order matters. The label
' passed in with the raw data is stored but then replaced by the built label.
Imports Obdedex.LogWrapper

''' <summary>
'''     Data type to contain information about available calibrations on the unit
''' </summary>
Public Class YukonCalibration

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

    ''' <summary>Label containing either the name (Kv, mR) of the calibration or just the Anode/Filter</summary>
    Public ReadOnly Property Label As String
        Get
            Return _label
        End Get
    End Property

    ''' <summary>Friendly name of the calibration (Kv, mR)</summary>
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>Serial number of the Yukon the calibration belongs to</summary>
    Public ReadOnly Property Serial As String
        Get
            Return _serial
        End Get
    End Property

    ''' <summary>Anode</summary>
    Public ReadOnly Property Anode As String
        Get
            Return _anode
        End Get
    End Property

    ''' <summary>Filter</summary>
    Public ReadOnly Property Filter As String
        Get
            Return _filter
        End Get
    End Property

    ''' <summary>Modality</summary>
    Public ReadOnly Property Modality As String
        Get
            Return _modality
        End Get
    End Property

    ''' <summary>SensorType ("diode", etc)</summary>
    Public ReadOnly Property SensorType As String
        Get
            Return _sensorType
        End Get
    End Property

    ''' <summary>Calibration Id (UUID)</summary>
    Public ReadOnly Property Id As String
        Get
            Return _id
        End Get
    End Property

    ''' <summary>
    '''     Combined Anode/Filter in a human readable format (Diagnostic W/Al, General W/Al, CT W/Cu, etc)
    '''     (Derived from other data)
    ''' </summary>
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

    ''' <summary>
    ''' Every field is copied unchanged from RawCalibration. The Build functions below read these
    ''' fields and the properties over them, so they must run after these assignments.
    ''' </summary>
    Public Sub New(rawCalibration As RawCalibration)
        _anode = rawCalibration.MSCalAnode
        _filter = rawCalibration.MSCalFilter
        _id = rawCalibration.MSCalId
        _label = rawCalibration.MSCalLabel
        _modality = rawCalibration.MSCalModality
        _name = rawCalibration.MSCalName
        _serial = rawCalibration.MSSerial
        _sensorType = rawCalibration.MSCalSensorType
        _groupName = rawCalibration.MSCalGroupName

        ' BuildLabel reads _afCombination and BuildLabelWithGroup reads _label. Reordering these
        ' calls would build from values not yet derived.
        _afCombination = BuildAFCombination()
        _label = BuildLabel()
        _labelWithGroup = BuildLabelWithGroup()

    End Sub


    Private Function BuildLabel() As String
        Dim result As String = ""
        ' For example, modality "CT" with name "Kv" gives "CT (Kv)". A name of "Standard",
        ' "General" or "Diagnostic" is treated like an empty one, so the label is just "CT".
        If (String.IsNullOrEmpty(_name) OrElse IsEvilDefaultName()) Then
            result = _afCombination
        Else
            result = $"{_afCombination} ({_name})"
        End If
        Return result
    End Function

    Private Function IsEvilDefaultName() As Boolean
        Return _name = "Standard" OrElse _name = "General" OrElse _name = "Diagnostic"
    End Function

    ''' <summary>
    ''' The tests run in order and compare case-sensitively, so a Diagnostic or General calibration
    ''' with W/Al takes the first branch. For example, General with Mo/Rh gives "Diagnostic Mo/Rh".
    ''' Mammo with W/Al gives "W/Al Mammo". Mammo with Mo/Mo falls through to plain "Mo/Mo".
    ''' </summary>
    Private Function BuildAFCombination() As String
        Dim result As String = ""
        If (IsDefaultDiagnostic()) Then
            result = "W/Al Diagnostic"
        ElseIf (Modality = "General" OrElse Modality = "Diagnostic") Then
            result = "Diagnostic " + CombinedAnodeFilterString()
        ElseIf (Modality = "CT") Then
            result = "CT"
        ElseIf (IsDefaultMammo()) Then
            result = CombinedAnodeFilterString() + " Mammo"
        Else
            result = CombinedAnodeFilterString()
        End If
        Return result
    End Function

    ''' <summary>
    ''' For example, group "Room 1" with label "CT" gives "Room 1 - CT". A null or empty group
    ''' leaves the label unchanged.
    ''' </summary>
    Private Function BuildLabelWithGroup() As String
        Dim result As String = ""
        If (String.IsNullOrEmpty(_groupName)) Then
            result = _label
        Else
            result = $"{_groupName} - {_label}"
        End If
        Return result
    End Function


    ''' <summary>Things look nicer when the anode/filter is combined</summary>
    Private Function CombinedAnodeFilterString() As String
        Return _anode + "/" + _filter
    End Function

    Private Function IsDefaultDiagnostic() As Boolean
        If (Modality = "Diagnostic" OrElse Modality = "General") Then
            If (Anode = "W") Then
                If (Filter = "Al") Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Private Function IsDefaultMammo() As Boolean
        Return Modality = "Mammo" AndAlso Anode = "W" AndAlso Filter = "Al"
    End Function

    ''' <summary>
    ''' Built from a default RawCalibration, so every field and derived label comes from that type's
    ''' initial values.
    ''' </summary>
    Public Shared Function Empty() As YukonCalibration
        Return New YukonCalibration(New RawCalibration)
    End Function
End Class
