' Keeps the profile adjuster's preferred item type map in line with the voltage type chosen in
' settings. It applies the setting once at construction and again each time the settings wrapper
' reports a change, until it is disposed. Only the KiloVoltPeak key is managed: a non-peak choice
' maps it to the chosen type, and the peak choice removes it. PreferredItemTypesChanged fires only
' when the map actually changes.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

'Wraps measurement setting by injecting into the IAdjustTheAutoProfile.PreferredItemTypes
'where the default item type is standing either as: Key is the default ItemType, Value the preferred one.
'If the default item type is the preferred one, the slot with Key is removed.
Friend Class PreferredItemTypesInjector
    Implements IDisposable

    Public Event PreferredItemTypesChanged As EventHandler

    Private ReadOnly _profileAdjuster As IAdjustTheAutoProfile
    Private ReadOnly _settingsWrapper As SettingsWrapper
    Private _isDisposed As Boolean

    Public Sub New(profileAdjuster As IAdjustTheAutoProfile, settingsWrapper As SettingsWrapper)
        _profileAdjuster = profileAdjuster
        _settingsWrapper = settingsWrapper
        ' Subscribers cannot attach before the constructor returns, so any change made by this
        ' first call raises the event to no handlers.
        SetPreferredItemTypeFromSettings()
        AddHandler _settingsWrapper.SettingsWereChanged, AddressOf OnSettingsChanged
    End Sub

    Private Sub OnSettingsChanged(sender As Object, e As EventArgs)
        SetPreferredItemTypeFromSettings()
    End Sub

    Private Sub SetPreferredItemTypeFromSettings()
        ' Any voltage type other than average or practical peak, including unknown values, falls
        ' back to KiloVoltPeak, which clears the entry.
        Select Case _settingsWrapper.PreferredVoltageType
            Case VoltageType.AverageVoltage
                SetPreferredItemType(ItemTypes.KVAverage)
            Case VoltageType.PracticalPeakVoltage
                SetPreferredItemType(ItemTypes.KVPPV)
            Case Else
                SetPreferredItemType(ItemTypes.KiloVoltPeak)
        End Select
    End Sub

    Private Sub SetPreferredItemType(preferredType As ItemType)
        Dim defaultType As ItemType = ItemTypes.KiloVoltPeak

        If preferredType.Equals(defaultType) Then
            RemoveKiloVoltPeakAsItIsTheDefault()
        Else
            SetPreferredItemType(defaultType, preferredType)
        End If
    End Sub

    Private Sub RaisePreferredItemTypesChanged()
        RaiseEvent PreferredItemTypesChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Adds the entry, replaces it, or leaves it alone, so repeated calls with the same setting
    ''' raise nothing. Example: switching from average to practical peak finds KiloVoltPeak mapped
    ''' to KVAverage, replaces it with KVPPV and raises the event once.
    ''' </summary>
    Private Sub SetPreferredItemType(defaultType As ItemType, preferredType As ItemType)
        If Not _profileAdjuster.PreferredItemTypes.ContainsKey(defaultType) Then
            _profileAdjuster.PreferredItemTypes.Add(defaultType, preferredType)
            RaisePreferredItemTypesChanged()
        ElseIf Not _profileAdjuster.PreferredItemTypes(defaultType).Equals(preferredType) Then
            _profileAdjuster.PreferredItemTypes(defaultType) = preferredType
            RaisePreferredItemTypesChanged()
        End If

    End Sub

    Private Sub RemoveKiloVoltPeakAsItIsTheDefault()
        If _profileAdjuster.PreferredItemTypes.ContainsKey(ItemTypes.KiloVoltPeak) Then
            _profileAdjuster.PreferredItemTypes.Remove(ItemTypes.KiloVoltPeak)
            RaisePreferredItemTypesChanged()
        End If
    End Sub

    ''' <summary>
    ''' The handler is removed only on the first explicit dispose; later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                RemoveHandler _settingsWrapper.SettingsWereChanged, AddressOf OnSettingsChanged
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
