Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices
Imports Talbelia.AccuGold.ViewModel.My.Resources


Namespace WaveTab
''' <summary>
''' Bundles together a label and the action to be fired when the respective bandwidth filter setting is selected. 
''' </summary>
Public Class BandwidthFilterSetting
    ''' <summary>
    ''' The Label for this Setting as it shall appear in the UI
    ''' </summary>
    Property Label As String

    ''' <summary>
    ''' The Action to be fired when this setting is selected
    ''' </summary>
    Property ActionUponSelection As Action

    Public Overrides Function ToString() As String
        Return Label
    End Function
End Class

''' <summary>
''' Manages the current bandwidth filter setting based off of user selection as well as the state 
''' of the measurement. 
''' </summary>
Public Class BandwidthFilterViewModel
    Inherits ViewModelBase

    ''' <summary>
    ''' Each constant must equal its property name for bindings to pick up the change.
    ''' </summary>
    Public Const SelectedFilterPN As String = "SelectedFilter"
    Public Const FiltersPN As String = "Filters"
    Public Const SelectedFilterNamePN As String = "SelectedFilterName"
    Public Const IsFilteredPN As String = "IsFiltered"

    Private _selectedFilter As BandwidthFilterSetting

    ''' <summary>
    ''' The currently selected filter. The Setter also applies the filter if possible. 
    ''' </summary>
    Public Property SelectedFilter As BandwidthFilterSetting
        Get
            Return _selectedFilter
        End Get
        Set(value As BandwidthFilterSetting)
            _selectedFilter = value
            RaiseSelectedFilterPropertiesChanged()
            ' Notifies first, then runs the action. The action works on the measurement that is
            ' selected at that moment.
            ApplySelectedFilter()
        End Set
    End Property

    Private Sub RaiseSelectedFilterPropertiesChanged()
        RaisePropertyChanged(IsFilteredPN)
        RaisePropertyChanged(SelectedFilterPN)
        RaisePropertyChanged(SelectedFilterNamePN)
    End Sub

    Private Sub ApplySelectedFilter()
        _selectedFilter.ActionUponSelection.Invoke()
    End Sub

    ''' <summary>
    ''' Sets the selected filter without applying the filter
    ''' </summary>
    Private WriteOnly Property SelectedFilterInternal As BandwidthFilterSetting
        Set(value As BandwidthFilterSetting)
            ' Used when the setting is read back from a measurement, so the filter is not written
            ' back to it.
            _selectedFilter = value
            RaiseSelectedFilterPropertiesChanged()
        End Set
    End Property

    Private ReadOnly _filters As New ObservableCollection(Of BandwidthFilterSetting)
    ''' <summary>
    ''' The possible filterSettings
    ''' </summary>
    Public ReadOnly Property Filters As ObservableCollection(Of BandwidthFilterSetting)
        Get
            Return _filters
        End Get
    End Property

    ''' <summary>
    ''' Keyed by bandwidth in hertz, with key 0 as "Filter Off". IsFiltered, the initial setting and
    ''' every reset look up key 0, so that entry must exist.
    ''' </summary>
    Private ReadOnly _filtersMap As New Dictionary(Of Integer, BandwidthFilterSetting)

    ''' <summary>
    ''' The Name of the currently active filter with additional text explaining that it is in preview. If
    ''' there is no filter, an empty string is returned.
    ''' </summary>
    Public ReadOnly Property SelectedFilterName As String
        Get
            If IsFiltered Then
                ' The label is placed into the resource text, e.g. "60 Hz" for the 60 Hz entry.
                Return String.Format(ViewModelResources.BandwidthFilterSettingInPreviewWaveFormat, _selectedFilter.Label)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Whether a filter is currently applied
    ''' </summary>
    Public ReadOnly Property IsFiltered As Boolean
        Get
            ' Compares by reference with the "Filter Off" entry. Any other selection counts as
            ' filtered.
            Return Not _filtersMap.Item(0) Is _selectedFilter
        End Get
    End Property

    ''' <summary>
    ''' Order matters. GetInstances assigns the WithEvents model, which hooks the Handles handlers.
    ''' The map must be built before key 0 is read.
    ''' </summary>
    Public Sub New()
        GetInstances()
        BuildFilterSettings()
        SetStandardFilterSetting()
    End Sub

    Private Sub GetInstances()
        _model = ViewModelLocator.Model
        _device = ViewModelLocator.Device
    End Sub

    Private Sub BuildFilterSettings()
        Dim filteroff As New BandwidthFilterSetting With {
            .Label = "Filter Off",
            .ActionUponSelection = Sub() RemoveBandwidthFilter()
        }
        Dim filter15 As New BandwidthFilterSetting With {
            .Label = "15 Hz",
            .ActionUponSelection = Sub() SetBandwidthFilter(15)
        }
        Dim filter60 As New BandwidthFilterSetting With {
            .Label = "60 Hz",
            .ActionUponSelection = Sub() SetBandwidthFilter(60)
        }
        Dim filter300 As New BandwidthFilterSetting With {
            .Label = "300 Hz",
            .ActionUponSelection = Sub() SetBandwidthFilter(300)
        }
        Dim filter1000 As New BandwidthFilterSetting With {
            .Label = "1000 Hz",
            .ActionUponSelection = Sub() SetBandwidthFilter(1000)
        }
        ' Each key equals the hertz that entry passes to SetBandwidthFilter, so a value read back
        ' from a measurement finds its entry.
        _filtersMap.Add(0, filteroff)
        _filtersMap.Add(15, filter15)
        _filtersMap.Add(60, filter60)
        _filtersMap.Add(300, filter300)
        _filtersMap.Add(1000, filter1000)

        ' The order of these adds is the order shown in the UI list.
        _filters.Add(filteroff)
        _filters.Add(filter15)
        _filters.Add(filter60)
        _filters.Add(filter300)
        _filters.Add(filter1000)
    End Sub

    Private Sub RemoveBandwidthFilter()
        GetWrapperForCurrentMeasurement().RemoveBandwidthFilter()
    End Sub

    Private Function GetWrapperForCurrentMeasurement() As IMeasurementWrapper
        Dim measurement As SingleMeasurement = _model.SelectedMeasurement
        ' A new wrapper on every call, so actions always target the measurement selected when they
        ' run.
        Return New MeasurementWrapper(measurement, _device)
    End Function

    Private Sub SetBandwidthFilter(bandwidthHertz As Integer)
        Dim wrapper As IMeasurementWrapper = GetWrapperForCurrentMeasurement()
        wrapper.SetBandwidthFilterHertz(bandwidthHertz)
    End Sub

    Private Sub SetStandardFilterSetting()
        ' Writes the field directly, so construction raises no notifications and applies no
        ' filter.
        _selectedFilter = _filtersMap.Item(0)
    End Sub

#Region "Attach and Detatch model and DeviceEvents"
    Private WithEvents _model As Model
    Private _device As AccuGoldDevice

    Private Sub ModelSelectedMeasurementChanged(sender As Object, e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementChanged
        UpdateFilterSetting()
    End Sub

#End Region

    Private Sub UpdateFilterSetting()
        ' This reads as (SelectedMeasurement Is Nothing) = False, i.e. a measurement is selected.
        If _model.SelectedMeasurement Is Nothing = False Then
            UpdateFilterSettingFromMeasurement()
        Else
            ResetFilterSetting()
        End If
    End Sub

    Private Sub UpdateFilterSettingFromMeasurement()
        Dim wrapper As IMeasurementWrapper = GetWrapperForCurrentMeasurement()
        If wrapper.IsBandwidthFilterEnabled() Then
            UpdateFilterSettingFromMeasurementFlag(wrapper)
        Else
            ResetFilterSetting()
        End If
    End Sub

    Private Sub UpdateFilterSettingFromMeasurementFlag(wrapper As IMeasurementWrapper)
        Dim BandwidthValue = wrapper.GetBandwidthFilterHertz()
        ' Example: a measurement reporting 60 selects the "60 Hz" entry. A value that is not a
        ' key, such as 120, falls back to "Filter Off".
        If _filtersMap.ContainsKey(BandwidthValue) Then
            SelectedFilterInternal = _filtersMap.Item(BandwidthValue)
        Else
            ResetFilterSetting()
        End If
    End Sub

    Private Sub ResetFilterSetting()
        SelectedFilterInternal = _filtersMap.Item(0)
    End Sub

    Private Sub ModelSelectedMeasurementStateChanged(sender As Object, e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementStateChanged
        ' The setting is re-read on state changes of the selected measurement, not only when the
        ' selection changes.
        UpdateFilterSetting()
    End Sub
End Class
End Namespace
