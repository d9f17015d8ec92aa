' Pairs a kV stack calibration with a multisensor correction and derives display and identity
' strings for the pair at construction. The header used for naming comes from the correction,
' unless that is the identity correction, in which case the calibration's header is used.
' FillProperties then sets the name, the anode/filter pair, the group, the label and the
' identifier in that order, because each step reads fields written by the earlier ones.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Public Class MultisensorCalibrationAndCorrection

  ''' <summary>
  ''' Standard, Diagnostic and General count as generic default names in NameIsEvilDefault;
  ''' Diagnostic and CT also serve as group labels in SetAFGroup.
  ''' </summary>
  Private Const StandardLabel As String = "Standard"

  Private Const DiagnosticLabel As String = "Diagnostic"
  Private Const CTLabel As String = "CT"
  Private Const GeneralLabel As String = "General"

  Private ReadOnly _calibration As IKVStackCalibration
  Private ReadOnly _correction As IMultisensorCorrectionBase
  Private _name As String
  Private _identifier As String
  Private _anode As AnodeFilterMaterial
  Private _filter As AnodeFilterMaterial
  Private _modality As Modality
  Private _afcombination As String
  Private _groupName As String
  Private _label As String
  Private ReadOnly _calibrationOnly As Boolean

  Public ReadOnly Property Label As String
    Get
      Return _label
    End Get
  End Property

  Public ReadOnly Property LabelWithGroup As String
    Get
      Dim result As String
      If String.IsNullOrEmpty(_groupName) Then
        result = _label
      Else
        ' With group "G" and label "W/Al", this gives "G - W/Al".
        result = $"{_groupName} - {_label}"
      End If
      Return result
    End Get
  End Property

  Public ReadOnly Property Name As String
    Get
      Return _name
    End Get
  End Property

  Public ReadOnly Property GroupName As String
    Get
      Return _groupName
    End Get
  End Property

  Public ReadOnly Property Identifier As String
    Get
      Return _identifier
    End Get
  End Property

  Public ReadOnly Property Modality As Modality
    Get
      Return _modality
    End Get
  End Property

  Public ReadOnly Property Anode As AnodeFilterMaterial
    Get
      Return _anode
    End Get
  End Property

  Public ReadOnly Property Filter As AnodeFilterMaterial
    Get
      Return _filter
    End Get
  End Property

  Public ReadOnly Property Calibration As IKVStackCalibration
    Get
      Return _calibration
    End Get
  End Property

  Public ReadOnly Property Correction As IMultisensorCorrectionBase
    Get
      Return _correction
    End Get
  End Property

  Public ReadOnly Property AFCombination As String
    Get
      Return _afcombination
    End Get
  End Property

  Public Sub New(calibration As IKVStackCalibration)
    ' Without a correction, the identity correction is used, so naming falls back to the
    ' calibration header.
    Me.New(calibration, IdentityMultisensorCorrection.CreateIdentity())
  End Sub

  Public Sub New(calibration As IKVStackCalibration, correction As IMultisensorCorrectionBase)
    If calibration Is Nothing Then
      Throw New ArgumentNullException("calibration")
    End If
    If correction Is Nothing Then
      Throw New ArgumentNullException("correction")
    End If

    _calibration = calibration
    _correction = correction

    FillProperties()
  End Sub

  Private Sub FillProperties()
    Dim namingPart As IMultisensorCalibrationAndCorrectionHeaderBase = GetNamingPart()

    SetName(namingPart)
    SetAnodeFilter(namingPart)
    SetAFGroup(namingPart)
    SetLabel(namingPart)
    SetIdentifier()
  End Sub

  Private Function GetNamingPart() As IMultisensorCalibrationAndCorrectionHeaderBase
    Dim namingPart As IMultisensorCalibrationAndCorrectionHeaderBase
    If HasCorrection() Then
      namingPart = _correction
    Else
      namingPart = _calibration
    End If
    Return namingPart
  End Function

  Private Sub SetName(namingPart As IMultisensorCalibrationAndCorrectionHeaderBase)
    ' Null header names become empty strings, so later checks and concatenations never see
    ' Nothing.
    _name = If(namingPart.Name, "")
    _groupName = If(namingPart.GroupName, "")
  End Sub

  Private Sub SetLabel(namingPart As IMultisensorCalibrationAndCorrectionHeaderBase)
    ' For example, combination "W/Al" with name "Foo" gives "W/Al (Foo)"; an empty name or one of
    ' the default names gives just "W/Al".
    If String.IsNullOrEmpty(_name) OrElse NameIsEvilDefault(namingPart) Then
      _label = _afcombination
      Return
    End If

    _label = $"{_afcombination} ({_name})"
  End Sub

  Private Shared Function NameIsEvilDefault(namingPart As IMultisensorCalibrationAndCorrectionHeaderBase) As Boolean
    Return namingPart.Name = StandardLabel OrElse
           namingPart.Name = GeneralLabel OrElse
           namingPart.Name = DiagnosticLabel
  End Function

  Private Function HasCorrection() As Boolean
    ' The comparison is by Guid against a freshly created identity correction, so any correction
    ' carrying the identity's Guid counts as no correction.
    Return _correction.Guid <> IdentityMultisensorCorrection.CreateIdentity().Guid
  End Function

  Private Sub SetAFGroup(namingPart As IMultisensorCalibrationAndCorrectionHeaderBase)
    Dim result As String
    ' This relies on SetAnodeFilter having run first. Diagnostic with W/Al gives "Diagnostic";
    ' Diagnostic with another pair gives "Diagnostic " plus "anode/filter"; Tomo gives "CT"; any
    ' other modality gives just the pair, such as "W/Al".
    If namingPart.Modality = Modality.Diagnostic AndAlso _anode = AnodeFilterMaterial.W AndAlso _filter = AnodeFilterMaterial.Al Then
      result = DiagnosticLabel
    ElseIf namingPart.Modality = Modality.Diagnostic Then
      result = $"{DiagnosticLabel} {GetAnodeFilter()}"
    ElseIf namingPart.Modality = Modality.Tomo Then
      result = CTLabel
    Else
      result = GetAnodeFilter()
    End If

    _afcombination = result
  End Sub

  Private Function GetAnodeFilter() As String
    Return _anode.ToString() & "/" & _filter.ToString()
  End Function

  Private Sub SetIdentifier()
    ' Version1 sensors are identified by the two Guids alone. Other generations combine the
    ' serial, the calibration name, the grouped label, the issue date and the correction Guid, so
    ' this must run after the label is set.
    If _calibration.SensorGeneration = SensorGeneration.Version1 Then
      _identifier = _calibration.Guid.ToString() & _correction.Guid.ToString()
    Else
      _identifier = _calibration.SensorSerial & _calibration.Name & LabelWithGroup & _calibration.IssueDate.ToString() & _correction.Guid.ToString()
    End If
  End Sub

  Private Sub SetAnodeFilter(namingPart As IMultisensorCalibrationAndCorrectionHeaderBase)
    ' The pair defaults to a W anode and an Al filter only when both materials are NotSet; if just
    ' one is NotSet, the header values are kept as they are.
    If namingPart.AnodeMaterial = AnodeFilterMaterial.NotSet AndAlso
       namingPart.FilterMaterial = AnodeFilterMaterial.NotSet Then

      _anode = AnodeFilterMaterial.W
      _filter = AnodeFilterMaterial.Al

    Else
      _anode = namingPart.AnodeMaterial
      _filter = namingPart.FilterMaterial
    End If

    _modality = namingPart.Modality
  End Sub
End Class
