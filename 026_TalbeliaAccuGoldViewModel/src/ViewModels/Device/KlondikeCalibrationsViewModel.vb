' Keeps the device's calibrations in a grouped, sorted list for the UI and turns a user's choice
' into a settings request sent through the messenger. A YukonCalibrationsChangedMessage replaces
' the contents of one internal list, which the CollectionViewSource and the menu both read, so the
' view is refreshed and notifications are raised after each change. Setting SelectedCalibration
' does not store the value: it only sends a RequestSetSettingsMessage, and the stored selection
' changes when the next calibrations message brings it back. State messages decide whether the
' selection may change and can empty the list. Cleanup unregisters both message handlers.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data
Imports GalaSoft.MvvmLight
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient

Namespace ViewModels.Device


    Public Class KlondikeCalibrationsViewModel
        Inherits ViewModelBase

        Private Shared ReadOnly Log As New Logger(GetType(KlondikeCalibrationsViewModel).FullName)

        'Copy of the yukon internal list
        Private _calibrationsInternal As List(Of YukonCalibration)

        ''' <summary>
        ''' The view wraps _calibrationsInternal itself, not a copy, so clearing or refilling that
        ''' list changes what the view shows once View.Refresh is called.
        ''' </summary>
        Private _calibrations As CollectionViewSource

        Public ReadOnly Property Calibrations As CollectionViewSource
            Get
                Return _calibrations
            End Get
        End Property

        Private _selectedCalibration As YukonCalibration

        Public Property SelectedCalibration As YukonCalibration
            Get
                Return _selectedCalibration
            End Get
            Set(value As YukonCalibration)

                ' The setter never stores the value; _selectedCalibration is only updated later by
                ' OnCalibrationsChangedMessage. A request is sent when both values exist with
                ' different Ids, or when nothing is selected yet and a value arrives. For example,
                ' current Id "A" and new Id "B" sends a request, new Id "A" sends nothing, and
                ' setting Nothing sends nothing.
                If AreNotEqual(value, _selectedCalibration) OrElse WasNotSetBefore(value, _selectedCalibration) Then
                    OnSetCalibration(value)
                End If
            End Set
        End Property

        Private Shared Function AreNotEqual(item1 As YukonCalibration, item2 As YukonCalibration) As Boolean
            Return item1 IsNot Nothing AndAlso item2 IsNot Nothing AndAlso item1.Id <> item2.Id
        End Function

        Private Shared Function WasNotSetBefore(item1 As YukonCalibration, item2 As YukonCalibration) As Boolean
            Return item1 IsNot Nothing AndAlso item2 Is Nothing
        End Function

        Public ReadOnly Property IsCalibrationsListNotEmpty As Boolean
            Get
                ' This is true only after a calibrations message has filled the list;
                ' HideCalibrations makes it false again.
                Return _calibrationsInternal.Count > 0
            End Get
        End Property

        Private _canChangeSelectedCalibration As Boolean

        Public ReadOnly Property CanChangeSelectedCalibration As Boolean
            Get
                Return _canChangeSelectedCalibration
            End Get
        End Property

        Public ReadOnly Property CalibrationsMenu As IEnumerable(Of CalibrationMenuItem)
            Get
                ' Each read builds a fresh menu from the current list, with
                ' CalibrationsMenuItemCommand as every item's callback. This is why a change
                ' notification for CalibrationsMenu is raised after each list change.
                Return CalibrationListToMenuConverter.Convert(_calibrationsInternal, AddressOf CalibrationsMenuItemCommand)
            End Get
        End Property

        Private Sub CalibrationsMenuItemCommand(menuItem As CalibrationMenuItem)

            'Find calibration matching the grandchild's GUID
            Dim target As YukonCalibration = Nothing

            ' This is a linear search by Id, and the first match wins. If no entry has the menu
            ' item's Id, for example because the list was cleared after the menu was built,
            ' nothing is selected and no request is sent.
            For Each calibration In _calibrationsInternal
                If calibration.Id = menuItem.Id Then
                    target = calibration
                    Exit For
                End If
            Next calibration

            If target IsNot Nothing Then               'After the loop, set selected state on the target. This will trigger a
                SelectedCalibration = target           'setting change message to the driver, which will select the calibration.
            End If
        End Sub

        Public Sub New()

            'Create grouping properties to sort into a calibration "tree" in the presentation layer
            Dim groupNameDescription = New PropertyGroupDescription("GroupName")
            Dim modalityDescription = New PropertyGroupDescription("Modality")

            'Create and load calibration list
            _calibrationsInternal = New List(Of YukonCalibration)()
            _calibrations = New CollectionViewSource()
            _calibrations.Source = _calibrationsInternal

            'Add sub-sort properties
            _calibrations.GroupDescriptions.Add(groupNameDescription)
            _calibrations.GroupDescriptions.Add(modalityDescription)
            ' The groups nest in the order they were added, GroupName first and then Modality.
            ' Within each group, items sort ascending by AFCombination.
            _calibrations.SortDescriptions.Add(New SortDescription("AFCombination", ComponentModel.ListSortDirection.Ascending))

            _canChangeSelectedCalibration = False

            ' The list was created empty just above, so this always yields Nothing. The selection
            ' stays empty until the first calibrations message arrives.
            _selectedCalibration = _calibrationsInternal.FirstOrDefault()

            'Register to events
            MessengerInstance.Register(Of YukonCalibrationsChangedMessage)(Me, AddressOf OnCalibrationsChangedMessage)
            ' Both registrations stay active until Cleanup unregisters them.
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        End Sub

        Private Sub OnCalibrationsChangedMessage(msg As YukonCalibrationsChangedMessage)
            Log.Log(LogLevel.Trace, "Enter")

            'Clear current list, load new calibrations.
            _calibrationsInternal.Clear()
            ' The list is cleared and refilled in place rather than replaced, because
            ' CollectionViewSource.Source points at this same instance.
            _calibrationsInternal.AddRange(msg.Calibrations)

            'Accept the selected calibration sent with the message.
            _selectedCalibration = msg.SelectedCalibration

            ' Receiving calibrations enables selection whatever the last state was. A later state
            ' message can disable it again.
            _canChangeSelectedCalibration = True

            RaisePropertyChanged("Calibrations")
            RaisePropertyChanged("SelectedCalibration")

            RaisePropertyChanged("IsCalibrationsListNotEmpty")
            RaisePropertyChanged("CanChangeSelectedCalibration")

            ' Signal the collection view to refresh the calibration grouping
            _calibrations.View.Refresh()

            ' Signal changed dataset in the calibrations menu
            RaisePropertyChanged(NameOf(CalibrationsMenu))

            ' Logs the Id of the accepted selection, or a note that none was sent.
            LogSelection()
        End Sub

        Private Sub LogSelection()
            If _selectedCalibration IsNot Nothing Then
                Log.Log(LogLevel.Debug, "Selected Calibration: {0}", _selectedCalibration.Id)
            Else
                Log.Log(LogLevel.Debug, "No Calibration selected")
            End If
        End Sub

        Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
            Dim state As KlondikeUiState = KlondikeUiStateMapFactory.Default(msg.Content)

            ' Only CanChangeCalibration enables changing the selection. Every other value,
            ' including CalibrationsHidden, disables it.
            Select Case state.CalibrationsComboboxState
                Case CalibrationsComboboxState.CanChangeCalibration
                    _canChangeSelectedCalibration = True
                Case Else
                    _canChangeSelectedCalibration = False
            End Select

            RaisePropertyChanged("CanChangeSelectedCalibration")

            ' Clear calibrations
            If state.CalibrationsComboboxState = CalibrationsComboboxState.CalibrationsHidden Then
                ' In the hidden state the list is also emptied, on top of selection being
                ' disabled.
                HideCalibrations()
            End If
        End Sub

        Private Sub HideCalibrations()
            ' _selectedCalibration is left as it was, so SelectedCalibration still returns the
            ' previous item while the list is empty.
            _calibrationsInternal.Clear()

            RaisePropertyChanged("Calibrations")
            RaisePropertyChanged("SelectedCalibration")
            RaisePropertyChanged("IsCalibrationsListNotEmpty")

            ' Signal the collection view to refresh the calibration grouping
            _calibrations.View.Refresh()

            ' Signal changed dataset in the calibrations menu
            RaisePropertyChanged(NameOf(CalibrationsMenu))
        End Sub

        Private Sub OnSetCalibration(value As YukonCalibration)
            ' value is never Nothing here, because the setter's checks only pass non-null values.
            Log.Log(LogLevel.Debug, "Set Calibration to ""{0}""", value.Id)
            ' The calibration's Id is sent as a string value under ItemTypes.CalibrationGuid.
            MessengerInstance.Send(New RequestSetSettingsMessage(ItemTypes.CalibrationGuid, New ValueOfString(value.Id)))
        End Sub

        Public Overrides Sub Cleanup()
            MessengerInstance.Unregister(Of YukonCalibrationsChangedMessage)(Me, AddressOf OnCalibrationsChangedMessage)
            MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
            MyBase.Cleanup()
        End Sub
    End Class
End Namespace
