' Converts one device setting into a UI settings entry. Each of the setting's cases becomes a
' SettingCase labelled by GetLabelResource, and the selected case is found by comparing data. A
' setting whose first case is a Boolean becomes a switch entry, and any other setting becomes a
' combo box. GetLabelResource chooses the label text from the value's type and can also be called
' by other code in the assembly.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon

Namespace ViewModels.Device.Settings
    Public Class SettingsEntryConverter

        Public Shared Function Convert(element As YukonSetting, isSettingAvailable As Boolean) As SettingsEntryBase
            Dim groupId = New SettingsGroupId(element.Identifier)
            'just separated as SettingCase type is always the same (only the form of visuals differs)
            Dim cases As New List(Of SettingCase)
            Dim selectedCase As New SettingCase
            For Each c In element.Cases
                ' Data is compared by reference, so a case is selected only when it holds the same
                ' object as the setting's selected value; a null selection selects no case.
                Dim isSelected = IsSelectedValue(element.SelectedCase, c)
                ' The case id is the data's text form, so two cases whose data prints the same
                ' share an id.
                Dim settingCase = New SettingCase(c, c.Data.ToString(), GetLabelResource(c), isSelected, isSettingAvailable)
                cases.Add(settingCase)
                If isSelected Then selectedCase = settingCase
            Next
            ' With no match the first case is used; an empty Cases list makes First throw.
            If selectedCase = Nothing Then selectedCase = cases.First()

            Dim settingsEntry As SettingsEntryBase = New ComboBoxSettingsEntry(groupId, cases, selectedCase)
            ' Only the first case's type decides the entry kind, and for Boolean settings the
            ' combo box built above is discarded.
            If TypeOf element.Cases.First() Is ValueOfBoolean Then
                settingsEntry = New SwitchSettingsEntry(groupId, cases, selectedCase)
            End If

            Return settingsEntry
        End Function

        Private Shared Function IsSelectedValue(selected As ValueBase, item As ValueBase) As Boolean
            If selected Is Nothing Then Return False
            Return selected.Data Is item.Data
        End Function

        Friend Shared Function GetLabelResource(value As ValueBase) As LabelResource
            If TypeOf value Is Values.ValueOfSensorType Then
                ' Sensor types carry their own label resource, which is returned directly.
                Return CType(value, Values.ValueOfSensorType).Data.LabelResource
            ElseIf TypeOf value Is ValueOfBoolean Then
                Dim boolValue = CType(value, ValueOfBoolean)
                Dim labelManager = New FixedLabelResourceManager()
                If boolValue.Data Then
                    labelManager.AddOrSetLabel("tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionEnabled)
                Else
                    labelManager.AddOrSetLabel("tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionDisabled)
                End If
                Return labelManager.LabelResource("tempId")
            ElseIf TypeOf value Is Values.ValueWithPrecisionAndUnit(Of Double) Then
                Dim precisionValue = CType(value, Values.ValueWithPrecisionAndUnit(Of Double))
                Dim labelManager = New FixedLabelResourceManager()
                ' The data's text is joined to the unit symbol with no space, in the current
                ' culture; for example, 2.5 with symbol s gives 2.5s.
                labelManager.AddOrSetLabel("tempId", precisionValue.Data.ToString() & precisionValue.Unit.Symbol)
                Return labelManager.LabelResource("tempId")
            Else
                ' Any other value type falls back to the text of its data.
                Dim labelManager = New FixedLabelResourceManager()
                labelManager.AddOrSetLabel("tempId", value.Data.ToString())
                Return labelManager.LabelResource("tempId")
            End If
        End Function

        ''' <summary>
        ''' Private so the class cannot be instantiated; all its members are shared.
        ''' </summary>
        Private Sub New()

        End Sub

    End Class
End Namespace
