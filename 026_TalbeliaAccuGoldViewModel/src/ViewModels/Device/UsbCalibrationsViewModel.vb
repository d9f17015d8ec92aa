' Mirrors a device's multisensor calibration list, its selected calibration and whether that
' selection may change, exposing them as bindable properties for a view. The constructor
' subscribes to the device's PropertyChanged, and OnDevicePropertyChanged sends each relevant
' property name to an update method. Those methods copy and sort the calibrations into a grouped
' CollectionViewSource and a menu. Selection flows both ways: a menu pick sets
' SelectedCalibration, which writes to the device, and device changes update the same property. In
' design mode no list, view source or subscription is created, so the collection members stay
' Nothing.
Imports System.ComponentModel
Imports System.Windows.Data
Imports GalaSoft.MvvmLight
Imports Talbelia.Devices

Namespace ViewModels.Device
    Public Class UsbCalibrationsViewModel
        Inherits ViewModelBase
        Private ReadOnly _device As AccuGoldDeviceBase
        ''' <summary>
        ''' Serves as the Source of the CollectionViewSource and feeds the menu; it is cleared and
        ''' refilled in place so the view source keeps pointing at the same instance.
        ''' </summary>
        Private _calibrationsInternal As List(Of MultisensorCalibrationAndCorrection)
        Private _calibrations As CollectionViewSource
        Private _isCalibrationsNotEmpty As Boolean
        Private _selectedCalibration As MultisensorCalibrationAndCorrection

        Private _canChangeSelectedCalibration As Boolean

        Public Property IsMultisensorCalibrationsNotEmpty As Boolean
            Get
                Return _isCalibrationsNotEmpty
            End Get
            Protected Set
                _isCalibrationsNotEmpty = Value
                RaisePropertyChanged("IsMultisensorCalibrationsNotEmpty")
            End Set
        End Property

        Public Property SelectedCalibration As MultisensorCalibrationAndCorrection
            Get
                Return _selectedCalibration
            End Get
            Protected Set
                ' The reference check keeps a device echo from looping: if the device raises
                ' SelectedMultiSensorCalibration after this write, the update method finds the
                ' same reference and stops.
                If _selectedCalibration IsNot Value Then
                    _selectedCalibration = Value
                    _device.SelectedMultiSensorCalibration = Value
                    RaisePropertyChanged("SelectedCalibration")
                End If
            End Set
        End Property

        Public ReadOnly Property CalibrationsMenu As IEnumerable(Of CalibrationMenuItem)
            Get
                ' A new menu is built on every read from the current list;
                ' UpdateMultiSensorCalibrations raises this property's change so bindings read it
                ' again.
                Return CalibrationListToMenuConverter.Convert(_calibrationsInternal, AddressOf CalibrationsMenuItemCommand)
            End Get
        End Property

        ''' <summary>
        ''' The first calibration whose Identifier equals the item's Id is selected; if no
        ''' calibration matches, the selection stays unchanged.
        ''' </summary>
        Private Sub CalibrationsMenuItemCommand(menuItem As CalibrationMenuItem)
            Dim selectedCal As MultisensorCalibrationAndCorrection = Nothing
            For Each item As MultisensorCalibrationAndCorrection In _calibrationsInternal
                If item.Identifier = menuItem.Id Then
                    selectedCal = item
                    Exit For
                End If

            Next
            If selectedCal IsNot Nothing Then
                SelectedCalibration = selectedCal
            End If
        End Sub

        Public Property CanChangeSelectedMultisensorCalibration As Boolean
            Get
                Return _canChangeSelectedCalibration
            End Get
            Protected Set
                _canChangeSelectedCalibration = Value
                RaisePropertyChanged("CanChangeSelectedMultisensorCalibration")
            End Set
        End Property

        Public ReadOnly Property MultisensorCalibrations As CollectionViewSource
            Get
                Return _calibrations
            End Get
        End Property

        Public Sub New(ByVal device As AccuGoldDeviceBase)
            _device = device
            If Not IsInDesignMode Then
                _calibrationsInternal = New List(Of MultisensorCalibrationAndCorrection)()
                _calibrations = New CollectionViewSource()
                _calibrations.Source = _calibrationsInternal
                Dim groupDescriptionDevice As New PropertyGroupDescription("GroupName")
                Dim groupDescriptionModality As New PropertyGroupDescription("Modality")
                ' Items are grouped by GroupName first, then by Modality within each of those
                ' groups.
                _calibrations.GroupDescriptions.Add(groupDescriptionDevice)
                _calibrations.GroupDescriptions.Add(groupDescriptionModality)

                AddHandler _device.PropertyChanged, AddressOf OnDevicePropertyChanged
            End If
        End Sub

        Private Sub OnDevicePropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
            If e.PropertyName = "MultiSensorCalibrations" Then
                UpdateMultiSensorCalibrations()
            End If
            If e.PropertyName = "SelectedMultiSensorCalibration" Then
                UpdateSelectedMultiSensorCalibration()
            End If
            If e.PropertyName = "CanChangeMultiSensorCalibration" Then
                UpdateCanChangeMultiSensorCalibration()
            End If
        End Sub

        Private Sub UpdateMultiSensorCalibrations()

            ' The sort runs on a copy, so the device's own collection keeps its order.
            Dim multiSensorCalibrations As New List(Of MultisensorCalibrationAndCorrection)(_device.MultiSensorCalibrations)

            MultisensorCalibrationAndCorrectionSorter.Sort(multiSensorCalibrations)
            IsMultisensorCalibrationsNotEmpty = multiSensorCalibrations.Count > 0
            _calibrationsInternal.Clear()
            For Each calibration As MultisensorCalibrationAndCorrection In multiSensorCalibrations
                _calibrationsInternal.Add(calibration)
            Next
            ' A plain List raises no collection-change events, so without this refresh the view
            ' would not show the Clear and Add calls.
            _calibrations.View.Refresh()
            RaisePropertyChanged("CalibrationsMenu")
        End Sub

        Private Sub UpdateSelectedMultiSensorCalibration()
            If _selectedCalibration IsNot _device.SelectedMultiSensorCalibration Then
                SelectedCalibration = _device.SelectedMultiSensorCalibration
            End If
        End Sub

        Private Sub UpdateCanChangeMultiSensorCalibration()
            ' This only copies the device's flag; the setter raises a notification even when the
            ' value is unchanged.
            CanChangeSelectedMultisensorCalibration = _device.CanChangeMultiSensorCalibration
        End Sub

    End Class
End Namespace
