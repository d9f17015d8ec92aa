' A view model offers a fixed list of waveform bandwidth filter choices: off, 15, 60, 300 and 1000
' Hz. Each choice pairs a label with an action that sends a set or remove filter message. A user
' choice made through SelectedFilter runs that action. When the selected measurement or the
' display language changes, the selection is instead re-derived from the measurement's bandwidth
' item through SelectedFilterInternal, which raises the same notifications but sends no message. A
' separate static class registers or overwrites rendering formats for five time-interval item
' types in the shared standard format dictionary.
Imports System.Collections.ObjectModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows
Imports System.Windows.Media
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement

Namespace ViewModels.MeasurementViewModels.Wave

''' <summary>
''' Pairs the text shown in the filter list with the action run when the option is chosen; ToString
''' returns the label so list controls that display the object itself show that text.
''' </summary>
Public Class BandwidthFilterSetting
    Public Property Label As String
    Public Property ActionUponSelection As Action

    Public Overrides Function ToString() As String
        Return Label
    End Function
End Class

Public Class BandwidthFilterViewModel
    Inherits ViewModelBase

    Private _selectedFilter As BandwidthFilterSetting
    Private ReadOnly _filters As ObservableCollection(Of BandwidthFilterSetting)
    ''' <summary>
    ''' Keyed by bandwidth in hertz, with key 0 as the off option; IsFiltered, ResetFilterSetting
    ''' and the measurement lookup all depend on that 0 entry existing.
    ''' </summary>
    Private ReadOnly _filtersMap As Dictionary(Of Integer, BandwidthFilterSetting)
    ''' <summary>
    ''' Last non-null measurement received, kept so a language change can re-derive the selection; a
    ''' null measurement resets the selection but leaves this field unchanged.
    ''' </summary>
    Private _measurement As SingleMeasurement
    Private _filterOff As BandwidthFilterSetting
    Private _filter15 As BandwidthFilterSetting
    Private _filter60 As BandwidthFilterSetting
    Private _filter300 As BandwidthFilterSetting
    Private _filter1000 As BandwidthFilterSetting
    ''' <summary>
    ''' Identifies the measurement item that holds the filter bandwidth in hertz; whether a
    ''' measurement contains it decides whether any filter is shown as active.
    ''' </summary>
    Private Shared ReadOnly BandwidthFilterTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.WaveBandwidthFilterHertz, Global.Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer, Global.Talbelia.Devices.AccuGold.Definitions.DeviceTypes.AccuGoldUsbDevice)

    ''' <summary>
    ''' Setter used by the UI: it stores the value, notifies, then runs the option's action, so a
    ''' user pick sends a set or remove message; measurement syncing uses SelectedFilterInternal
    ''' instead to avoid sending one back.
    ''' </summary>
    Public Property SelectedFilter As BandwidthFilterSetting
        Get
            Return _selectedFilter
        End Get
        Set(value As BandwidthFilterSetting)
            _selectedFilter = value
            RaiseSelectedFilterPropertiesChanged()
            ApplySelectedFilter()
        End Set
    End Property

    Private Sub RaiseSelectedFilterPropertiesChanged()
        RaisePropertyChanged("IsFiltered")
        RaisePropertyChanged("SelectedFilter")
        RaisePropertyChanged("SelectedFilterName")
    End Sub

    ''' <summary>
    ''' Dereferences both the selection and its action, so SelectedFilter must be given one of the
    ''' options built in the constructor, never Nothing.
    ''' </summary>
    Private Sub ApplySelectedFilter()
        _selectedFilter.ActionUponSelection.Invoke()
    End Sub

    ''' <summary>
    ''' Setter for selections coming from measurement data; it does the storing and notifying of
    ''' SelectedFilter but skips the action, so syncing never re-sends a filter message.
    ''' </summary>
    Private WriteOnly Property SelectedFilterInternal As BandwidthFilterSetting
        Set(value As BandwidthFilterSetting)
            _selectedFilter = value
            RaiseSelectedFilterPropertiesChanged()
        End Set
    End Property

    Public ReadOnly Property Filters As ObservableCollection(Of BandwidthFilterSetting)
        Get
            Return _filters
        End Get
    End Property

    Public ReadOnly Property SelectedFilterName As String
        Get
            ' Non-empty only while a filter other than off is selected; the label is inserted into
            ' a localized format string.
            If IsFiltered Then
                Return String.Format(My.Resources.ViewModelResources.BandwidthFilterSettingInPreviewWaveFormat, _selectedFilter.Label)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property IsFiltered As Boolean
        Get
            ' Compares by reference with the off option; for example, a measurement reporting 60
            ' selects _filter60, so this returns True.
            Return Not (_filtersMap(0) Is _selectedFilter)
        End Get
    End Property

    Public Sub New()
        ' Messaging is skipped in the designer; handlers only fire after construction, so the
        ' fields they use are set by then.
        If Not IsInDesignMode Then
            InitMessaging()
        End If
        _filters = New ObservableCollection(Of BandwidthFilterSetting)
        _filtersMap = New Dictionary(Of Integer, BandwidthFilterSetting)

        ' Only the off label comes from resources and is refreshed on language change; the hertz
        ' labels are fixed text.
        _filterOff = New BandwidthFilterSetting With {.Label = My.Resources.ViewModelResources.BandwidthFilterViewModel_OptionOff, .ActionUponSelection = Sub() RemoveBandwidthFilter()}
        _filter15 = New BandwidthFilterSetting With {.Label = "15 Hz", .ActionUponSelection = Sub() SetBandwidthFilter(15)}
        _filter60 = New BandwidthFilterSetting With {.Label = "60 Hz", .ActionUponSelection = Sub() SetBandwidthFilter(60)}
        _filter300 = New BandwidthFilterSetting With {.Label = "300 Hz", .ActionUponSelection = Sub() SetBandwidthFilter(300)}
        _filter1000 = New BandwidthFilterSetting With {.Label = "1000 Hz", .ActionUponSelection = Sub() SetBandwidthFilter(1000)}

        _filtersMap.Add(0, _filterOff)
        _filtersMap.Add(15, _filter15)
        _filtersMap.Add(60, _filter60)
        _filtersMap.Add(300, _filter300)
        _filtersMap.Add(1000, _filter1000)

        ' Insertion order here is the order the options appear in the list.
        _filters.Add(_filterOff)
        _filters.Add(_filter15)
        _filters.Add(_filter60)
        _filters.Add(_filter300)
        _filters.Add(_filter1000)

        ' Assigned to the field directly, so construction neither notifies nor sends a filter
        ' message.
        _selectedFilter = _filtersMap(0)
    End Sub

    Private Sub InitMessaging()
        Messenger.Default.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
        ' On a language change, the off label is refreshed, the selection is re-synced from the
        ' stored measurement (or reset to off if none was received), and the empty property name
        ' tells bindings that all properties changed; this is needed because
        ' BandwidthFilterSetting raises no change notifications of its own.
        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg)
                                                                             _filterOff.Label = My.Resources.ViewModelResources.BandwidthFilterViewModel_OptionOff
                                                                             UpdateFilterSetting(_measurement)
                                                                             RaisePropertyChanged("")
                                                                         End Sub)
    End Sub

    Private Sub RemoveBandwidthFilter()
        MessengerInstance.Send(New RemoveBandwidthFilterMessage())
    End Sub

    Private Sub SetBandwidthFilter(bandwidthHertz As Integer)
        MessengerInstance.Send(New SetBandwidthFilterMessage(bandwidthHertz))
    End Sub

    Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
        UpdateFilterSetting(message.Content)
    End Sub

    Private Sub UpdateFilterSetting(measurement As SingleMeasurement)
        If measurement IsNot Nothing Then
            _measurement = measurement
            UpdateFilterSettingFromMeasurement()
        Else
            ResetFilterSetting()
        End If
    End Sub

    Private Sub UpdateFilterSettingFromMeasurement()
        ' A measurement without the bandwidth item is treated as unfiltered and shows off.
        If IsBandwidthFilterEnabled() Then
            UpdateFilterSettingFromMeasurementFlag()
        Else
            ResetFilterSetting()
        End If
    End Sub

    Private Function IsBandwidthFilterEnabled() As Boolean
        If _measurement.MeasurementItemCollection.Contains(BandwidthFilterTriple) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub UpdateFilterSettingFromMeasurementFlag()
        Dim bandwidthHertz = GetBandwidthFilterHertz()
        ' A bandwidth with no matching option, for example 120, falls back to off instead of
        ' throwing a missing-key error.
        If _filtersMap.ContainsKey(bandwidthHertz) Then
            SelectedFilterInternal = _filtersMap(bandwidthHertz)
        Else
            ResetFilterSetting()
        End If
    End Sub

    Private Function GetBandwidthFilterHertz() As Integer
        ' Expects the item's result to be a ValueOfInteger; any other result type makes CType
        ' throw an InvalidCastException.
        Return CType(_measurement.MeasurementItemCollection(BandwidthFilterTriple).Result, ValueOfInteger).Data
    End Function

    Private Sub ResetFilterSetting()
        SelectedFilterInternal = _filtersMap(0)
    End Sub
End Class

''' <summary>
''' Holds only a shared method; the private constructor prevents instances.
''' </summary>
<SuppressMessage("Microsoft.Performance", "CA1810:InitializeReferenceTypeStaticFieldsInline")>
Public NotInheritable Class WaveFormatDefinitions
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Registers or replaces entries in StandardFormatFactory.StandardFormats, so calling it again
    ''' overwrites earlier formats. Alpha 60 of 255 gives about 24% opacity for the pre-pulse fill,
    ''' and 46 gives about 18% translucent black for the pre- and post-main intervals. The main and
    ''' FWHM intervals start collapsed, with a transparent fill and no stroke.
    ''' </summary>
    Public Shared Sub SetStandardFormats()

        Dim formatDict = StandardFormatFactory.StandardFormats
        formatDict.AddOrSet(Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.PrePulseTimeInterval, New FormatForValueOfTimeInterval With {
                                .FillColor = New SolidColorBrush(Color.FromArgb(60, 251, 170, 70)),
                                .StrokeColor = New SolidColorBrush(Color.FromArgb(60, 251, 170, 70))}
                            )

        ' new format for pre - main signal interval
        formatDict.AddOrSet(Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.PreMainSignalInterval, New FormatForValueOfTimeInterval With {
                                .FillColor = New SolidColorBrush(Color.FromArgb(46, 0, 0, 0)),
                                .StrokeColor = New SolidColorBrush(Color.FromArgb(46, 0, 0, 0)),
                                .StrokeThickness = 1}
                            )

        ' new format for post - main signal interval
        formatDict.AddOrSet(Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.PostMainSignalInterval, New FormatForValueOfTimeInterval With {
                                .FillColor = New SolidColorBrush(Color.FromArgb(46, 0, 0, 0)),
                                .StrokeColor = New SolidColorBrush(Color.FromArgb(46, 0, 0, 0)),
                                .StrokeThickness = 1}
                            )

        ' new format for main signal interval
        formatDict.AddOrSet(Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.MainSignalInterval, New FormatForValueOfTimeInterval With {
                                .DefaultVisibility = Visibility.Collapsed,
                                .FillColor = Brushes.Transparent,
                                .StrokeThickness = 0}
                            )

        ' new format for fwhm interval
        formatDict.AddOrSet(Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.FWHMInterval, New FormatForValueOfTimeInterval With {
                                .DefaultVisibility = Visibility.Collapsed,
                                .FillColor = Brushes.Transparent,
                                .StrokeThickness = 0}
                            )
    End Sub
End Class

End Namespace
