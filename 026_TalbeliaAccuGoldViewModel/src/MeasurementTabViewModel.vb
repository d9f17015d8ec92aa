' Acts as the view model for a measurement tab. It wraps a shared Model and reacts to the Model's
' device connection, profile, profile item, selected measurement and measurement state events. In
' response it keeps MatrixItems in step with the current profile pair and lets an automatic
' profile adjuster reshape the active auto profile. That adjuster exists only after OnViewLoaded
' has loaded the profiles; until then, every adjustment path returns early. The class also builds
' a cached, filtered and reordered menu of sensor item types, exposes commands to edit custom
' profile cells and to jump to a parent measurement, and detaches its Model handlers on Dispose.
Option Explicit On
Imports System.Collections.ObjectModel 
Imports System.Collections.Specialized
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Public NotInheritable Class MeasurementTabViewModel
    Inherits ViewModelBase
    Implements IDisposable

#Region "Constants"
    ''' <summary>
    ''' Property names passed to RaisePropertyChanged; each must match its property's name exactly,
    ''' or bindings will not refresh.
    ''' </summary>
    Public Const IsMatrixWindowStayOnTopEnabledPN As String = "IsMatrixWindowStayOnTopEnabled"
    Public Const IsProfileCustomizationEnabledPN As String = "IsProfileCustomizationEnabled"
    Public Const MatrixItemsPN As String = "MatrixItems"
    Public Const CustomProfileRowCountPN As String = "CustomProfileRowCount"
    Public Const CustomProfileColumnCountPN As String = "CustomProfileColumnCount"
    Public Const ProfilesPN As String = "Profiles"
#End Region

#Region "Data members"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach automatically when the field is assigned;
    ''' Dispose removes those handlers again.
    ''' </summary>
    Private WithEvents _model As Model
    Private ReadOnly _previewWaveViewModel As PreviewWaveViewModel
    Private _matrixItems As MeasurementItemCollection
    Private _matrixMenuItems As ReadOnlyItemTypesDictionary
    Private _profiles As ViewingProfileCollectionViewModel
    ''' <summary>
    ''' Stays Nothing until LateLoadingOfProfiles runs, and every Adjust/TryToAdjust method returns
    ''' early while it is Nothing.
    ''' </summary>
    Private _profileAdjuster As AutomaticProfileAdjuster
    Private _changeMatrixItemForCustomProfileCommand As RelayCommand(Of ReadOnlyCollection(Of Object))
    Private _viewExtractedMeasurementParentCommand As RelayCommand

    Private ReadOnly _header As MeasurementTab.MeasurementHeader
#End Region

#Region "Constructor"

    Public Sub New()
        ' The parameterless constructor takes the shared Model from ViewModelLocator, so instances
        ' created without arguments all work on the same model.
        MyClass.New(ViewModelLocator.Model)
    End Sub

    Public Sub New(ByVal model As Model) 
        _model = model
        _previewWaveViewModel = new PreviewWaveViewModel(model)
        _header = new MeasurementTab.MeasurementHeader(_model)
        
        ' MatrixItems is filled from the model's current pair right away; later changes arrive
        ' through ModelProfileMeasurementItemsChanged.
        BuildMatrixItems()

        InitCommands()
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Model() As Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property PreviewWaveViewModel() As PreviewWaveViewModel
        Get
            Return _previewWaveViewModel
        End Get
    End Property

    Public ReadOnly Property IsProfileCustomizationEnabled() As Boolean
        Get
            ' This checks for the exact CustomProfile type, so a subclass of CustomProfile reports
            ' False here even though the TryCast in the row/column setters would accept it.
            Return (_model.Pair.Profile IsNot Nothing) AndAlso (_model.Pair.Profile.GetType() Is GetType(CustomProfile))
        End Get
    End Property

    Public Property MatrixItems() As MeasurementItemCollection
        Get
            Return _matrixItems
        End Get
        Private Set(ByVal value As MeasurementItemCollection)
            _matrixItems = value
            RaisePropertyChanged(MatrixItemsPN)
        End Set
    End Property

    Public Property Profiles As ViewingProfileCollectionViewModel
        Get
            Return _profiles
        End Get
        Set(ByVal value As ViewingProfileCollectionViewModel)
            _profiles = value
            RaisePropertyChanged(ProfilesPN)
        End Set
    End Property

    Public ReadOnly Property Header As MeasurementTab.MeasurementHeader
        get
            return _header
        End Get
    End Property

    Public Property IsMatrixWindowStayOnTopEnabled() As Boolean
        Get
            ' The value lives in user settings rather than a field, and the setter saves
            ' immediately so it persists across sessions.
            Return My.Settings.IsMatrixWindowStayOnTopEnabled
        End Get
        Set(ByVal value As Boolean)
            My.Settings.IsMatrixWindowStayOnTopEnabled = value
            My.Settings.Save()
            RaisePropertyChanged(IsMatrixWindowStayOnTopEnabledPN)
        End Set
    End Property

    Public ReadOnly Property ChangeMatrixItemForCustomProfileCommand() As RelayCommand(Of ReadOnlyCollection(Of Object))
        Get
            Return _changeMatrixItemForCustomProfileCommand
        End Get
    End Property

    Public ReadOnly Property ViewExtractedMeasurementParentCommand As RelayCommand
        Get
            Return _viewExtractedMeasurementParentCommand
        End Get
    End Property

    Public ReadOnly Property MatrixMenuItems As ReadOnlyItemTypesDictionary
        Get
            If _matrixMenuItems Is Nothing Then
                ' Built once on first access and then cached, so later changes to the sensor
                ' definitions are not reflected. Sensors are filtered to visible ones with
                ' Main/Additional item types sorted by label, then ordered with the digitizer
                ' first and the rest by descending item count.
                Dim reOrderedMenuItems As OrderedDictionary = CType(ReOrderSensorsByItemTypeCount(FilterSensorItemTypesForCustomProfile(Devices.SensorItemTypeDefinitions.SensorItemTypes)), OrderedDictionary)
                _matrixMenuItems = ReadOnlyItemTypesDictionary.Create(reOrderedMenuItems)
            End If
            Return _matrixMenuItems
        End Get
    End Property

    Public Property CustomProfileRowCount() As Integer
        Get
            ' Returns 0 when no profile is active; any profile type reports its rows, but the
            ' setter only writes to a CustomProfile and silently ignores others. Change
            ' notification for this property is raised only from ModelProfileChanged.
            If _model.Pair.Profile Is Nothing Then
                Return 0
            Else
                Return _model.Pair.Profile.Rows
            End If
        End Get
        Set(ByVal value As Integer)
            If _model.Pair.Profile IsNot Nothing Then
                Dim profile = TryCast(_model.Pair.Profile, CustomProfile)
                If profile IsNot Nothing Then
                    profile.Rows = value
                End If  
            End If
        End Set
    End Property

    Public Property CustomProfileColumnCount() As Integer
        Get
            ' Mirrors CustomProfileRowCount: 0 without a profile, and writes reach only a
            ' CustomProfile.
            If _model.Pair.Profile Is Nothing Then
                Return 0
            Else
                Return _model.Pair.Profile.Columns
            End If
        End Get
        Set(ByVal value As Integer)
            If _model.Pair.Profile IsNot Nothing Then
                Dim profile = TryCast(_model.Pair.Profile, CustomProfile)
                If profile IsNot Nothing Then
                    profile.Columns = value
                End If  
            End If
        End Set
    End Property
    
#End Region

#Region "Commands"

    Private Sub InitCommands()
        ' CanExecute of the change command follows IsProfileCustomizationEnabled, so the command
        ' is disabled unless a CustomProfile is active.
        _changeMatrixItemForCustomProfileCommand = New RelayCommand(Of ReadOnlyCollection(Of Object))(AddressOf OnChangeMatrixItemForCustomProfile, AddressOf CanChangeMatrixItemForCustomProfile) 
        _viewExtractedMeasurementParentCommand = New RelayCommand(AddressOf OnViewExtractedMeasurementParent, AddressOf CanViewExtractedMeasurementParent) 
    End Sub

#End Region

#Region "Methods"

    Private Sub BuildMatrixItems()
        ' The collection is reassigned only when it differs from the model's, which avoids raising
        ' a redundant MatrixItems change notification.
        If MatrixItems Is Nothing OrElse Not MatrixItems.Equals(_model.Pair.ProfileMeasurementItems) Then
            MatrixItems = _model.Pair.ProfileMeasurementItems
        End If
    End Sub

    Private Shared Function ReOrderSensorsByItemTypeCount(ByVal itemTypesDictionary As ItemTypesDictionary) As IDictionary
        ' The result is an OrderedDictionary keyed by SensorType, whose values are the sensor's
        ' item type collection; MatrixMenuItems casts it back to OrderedDictionary.
        Return PutDigitizerAtFirstPositionAndOrderOthersByCount(OrderByCount(itemTypesDictionary))
    End Function

    ''' <summary>
    ''' A SortedDictionary enumerates in ascending key order, and OrderByCount uses MaxValue minus
    ''' count as the key, so larger counts come first. Example: A has 5 items, Digitizer has 2 and B
    ''' has 7. They are enumerated as B, A, Digitizer, and the digitizer is then inserted at index
    ''' 0, giving Digitizer, B, A.
    ''' </summary>
    Private Shared Function PutDigitizerAtFirstPositionAndOrderOthersByCount(ByVal s As SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType)))) As OrderedDictionary
        Dim orderedMaxSampleSensorAndItems As OrderedDictionary = New OrderedDictionary()
        For Each kvp In s
            If kvp.Value.Item1.Equals(Devices.Sensors.Digitizer) Then
                orderedMaxSampleSensorAndItems.Insert(0, kvp.Value.Item1, kvp.Value.Item2)
            Else
                orderedMaxSampleSensorAndItems.Add(kvp.Value.Item1, kvp.Value.Item2)
            End If
        Next
        return orderedMaxSampleSensorAndItems
    End Function

    Private Shared Function OrderByCount(ByVal itemTypesDictionary As ItemTypesDictionary) As SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType)))
        Dim keyValuePairs As SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType))) = New SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType)))
        For Each kvp As KeyValuePair(Of SensorType, Collection(Of ItemType)) In itemTypesDictionary
            ' Sensors with equal counts collide on the key, so the loop steps down to the next
            ' free key. Example: two sensors with 3 items get MaxValue-3 and MaxValue-4, so the
            ' later one sorts first. If Add throws, the exception is swallowed and that sensor is
            ' left out of the result.
            Dim key As Integer = Integer.MaxValue - kvp.Value.Count
            Dim tuple = New Tuple(Of SensorType, ICollection(Of ItemType))(kvp.Key, kvp.Value)
            Try
                While keyValuePairs.ContainsKey(key)
                    key -= 1
                End While
                keyValuePairs.Add(key, tuple)
            Catch ex As Exception
               'Safety net to ensure a valid key
            End Try
        Next
        Return keyValuePairs
    End Function

    Private Sub ModelDeviceConnectionStateChanged(ByVal sender As Object, ByVal e As DeviceConnectionStateChangedEventArgs) Handles _model.DeviceConnectionStateChanged
        ' Auto adjustment from sensors runs only when a connection opens and the model reports an
        ' empty session, so existing measurements keep driving the profile.
        If e.ConnectionIsOpen Then
            If _model.IsSessionEmpty Then
                TryToAdjustProfileFromConnectedSensors()
            End If
        End If
    End Sub

    Private Sub ModelProfileChanged(ByVal sender As Object, ByVal e As ViewingProfileEventArgs) Handles _model.ProfileChanged
        ' The profile is adjusted before the notifications are raised, so bindings read the
        ' adjusted rows and columns.
        AdjustProfileIfNecessary()
        RaisePropertyChanged(IsProfileCustomizationEnabledPN)
        RaisePropertyChanged(CustomProfileColumnCountPN)
        RaisePropertyChanged(CustomProfileRowCountPN)
    End Sub

    Private Sub ModelProfileMeasurementItemsChanged(ByVal sender As Object, ByVal e As MeasurementDisplayProfilePairEventArgs) Handles _model.ProfileMeasurementItemsChanged
        BuildMatrixItems()
    End Sub

    Private Sub OnChangeMatrixItemForCustomProfile(ByVal parameter As ReadOnlyCollection(Of Object))
        Dim customProfile As CustomProfile = TryCast(_model.Pair.Profile, CustomProfile)
        ' The command parameter must hold exactly three items, in this order: a
        ' MeasurementItemIdentifierTriple, the new ItemType and the old SensorType. Anything else
        ' is ignored without error.
        If customProfile Is Nothing OrElse parameter Is Nothing OrElse parameter.Count <> 3 Then
            'Invalid parameter
            Return 
        End If

        EvaluateParameterAndChangeItemType(customProfile, parameter)
    End Sub

    Private Sub OnViewExtractedMeasurementParent()
        ' The parent link is resolved once. If it is Nothing, no session measurement can match and
        ' the selection is left unchanged. The first measurement whose id equals the link id
        ' becomes selected.
        Dim link = New Devices.MeasurementWrapper(_model.SelectedMeasurement, _model.Device).GetLinkToParentMeasurement()
        
        For Each singleMeasurement as SingleMeasurement in _model.Session.Measurements.Items
            Dim measurementId = New Devices.MeasurementWrapper(singleMeasurement, _model.Device).GetMeasurementId()
            If link IsNot Nothing AndAlso measurementId IsNot Nothing AndAlso measurementId.Data.Id.Equals(link.Data.Id) Then
                Model.SelectedMeasurement = singleMeasurement
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same search as OnViewExtractedMeasurementParent, so the command is enabled exactly
    ''' when executing it would find a parent; keep both loops in sync when changing the match rule.
    ''' </summary>
    Private Function CanViewExtractedMeasurementParent() As Boolean
        If _model.SelectedMeasurement IsNot Nothing Then
            Dim link = New Devices.MeasurementWrapper(_model.SelectedMeasurement, _model.Device).GetLinkToParentMeasurement()
            For Each singleMeasurement As SingleMeasurement In _model.Session.Measurements.Items
                Dim measurementId = New Devices.MeasurementWrapper(singleMeasurement, _model.Device).GetMeasurementId()
                If link IsNot Nothing AndAlso measurementId IsNot Nothing AndAlso measurementId.Data.Id.Equals(link.Data.Id) Then
                    Return true
                End If
            Next
        End If
        Return False
    End Function

    Private Shared Sub EvaluateParameterAndChangeItemType(ByVal customProfile As CustomProfile, ByVal parameter As ReadOnlyCollection(Of Object))
        ' TryCast yields Nothing for items of the wrong type, and the change is applied only if
        ' all three casts succeed. The device type passed along is always AccuGoldDevice.
        Dim measurementItemIdentifierTriple = TryCast(parameter(0), MeasurementItemIdentifierTriple)
        Dim newItemType = TryCast(parameter(1), ItemType)
        Dim oldSensorType = TryCast(parameter(2), SensorType)
        If newItemType IsNot Nothing AndAlso measurementItemIdentifierTriple IsNot Nothing AndAlso oldSensorType IsNot Nothing Then
            customProfile.ChangeItemType(measurementItemIdentifierTriple, newItemType, oldSensorType, Devices.DeviceTypes.AccuGoldDevice)
        End If
    End Sub

    Private Function CanChangeMatrixItemForCustomProfile() As Boolean
        Return IsProfileCustomizationEnabled
    End Function

    Private Shared Function FilterSensorItemTypesForCustomProfile(ByVal sensorItemTypes As ReadOnlyItemTypesDictionary) As ItemTypesDictionary
        Dim filteredTypes As ItemTypesDictionary = New ItemTypesDictionary()
        Dim hiddenSensors As List(Of SensorType) = GetHiddenSensors()
        ' Add on ItemTypesDictionary takes a sensor and a single ItemType, collecting the item
        ' types per sensor; the values enumerated here and in OrderByCount are those collections.
        For Each keyValuePair In sensorItemTypes
            'Filter all types for sensor
            If hiddenSensors.Contains(keyValuePair.Key) Then
                'Sensor is hidden filter all types
                Continue For
            End If

            'Add allowed types for sensor
            For Each itemType In keyValuePair.Value
                ' Only Main and Additional categories reach the menu; item types of any other
                ' category are dropped, and a sensor left with none never gets an entry.
                If itemType.Category Is StandardItemTypeCategories.Main Then
                    filteredTypes.Add(keyValuePair.Key, itemType)
                ElseIf itemType.Category Is StandardItemTypeCategories.Additional Then
                    filteredTypes.Add(keyValuePair.Key, itemType)
                End If
            Next itemType
        Next keyValuePair

        filteredTypes = SortDictionaryForValue(filteredTypes)
        Return filteredTypes
    End Function

    Private Shared Function GetHiddenSensors() As List(Of SensorType)
        ' The Null sensor and the empty sensor are never offered in the menu.
        Return New List(Of SensorType) From { Devices.Sensors.Null, StandardSensorTypes.EmptySensor }
    End Function

    Private Shared Function SortDictionaryForValue(ByVal inputDictionary As ItemTypesDictionary) As ItemTypesDictionary
        Dim sortedDictionary As ItemTypesDictionary = New ItemTypesDictionary()
        For Each keyValuePair In inputDictionary
            Dim values = keyValuePair.Value
            ' Item types are ordered by their label text with the default string comparison;
            ' sensors keep the order of the input dictionary.
            Dim sortedValues = values.OrderBy(Function(x) x.LabelResource.Label)
            
            For Each itemType In sortedValues
                sortedDictionary.Add(keyValuePair.Key, itemType)
            Next
        Next
        Return sortedDictionary
    End Function

    Public Sub OnViewLoaded()
        ' The view must call this for automatic profile adjustment to work. Each call reloads the
        ' profiles and replaces both Profiles and the adjuster.
        LateLoadingOfProfiles()
    End Sub
    
    Private Sub LateLoadingOfProfiles()
        'Lazy init the profiles
        Dim profiles = ViewingProfileCollectionViewModel.LoadProfilesAndMergeWithPredefined()
        ' The adjuster is bound to the first AutoProfile in the loaded list, or to a new one named
        ' "Auto Profile" if the list has none; a newly created profile is not added to the list.
        _profileAdjuster = Talbelia.Devices.AutomaticProfileAdjusterFactory.Create(GetAutoProfile(profiles))
        Me.Profiles = profiles
    End Sub

    Private Shared Function GetAutoProfile(ByVal profiles As ViewingProfileCollection) As AutoProfile
        ' This matches the exact AutoProfile type only; subclasses are not picked up.
        Dim autoProfiles = (From p In profiles Where p.GetType() Is GetType(AutoProfile))
        Dim profile As AutoProfile
        If autoProfiles.Count = 0 Then
            profile = New AutoProfile("Auto Profile")
        Else
            profile = CType(autoProfiles.First(), AutoProfile)
        End If
        Return profile
    End Function

    ''' <summary>
    ''' Adjusts only when a measurement is selected, the adjuster exists and the active profile is
    ''' the adjuster's auto profile, compared by Id. Any profile the user picked by hand is left
    ''' untouched.
    ''' </summary>
    Private Sub AdjustProfileIfNecessary() 
        If _model.SelectedMeasurement Is Nothing OrElse _profileAdjuster Is Nothing Then
            Return
        End If
        If _model.Pair.Profile Is Nothing Then
            Return
        End If
        If _model.Pair.Profile.Id <> _profileAdjuster.Profile.Id Then
            Return
        End If
        _profileAdjuster.AdjustProfileToMeasurement(_model.SelectedMeasurement)
    End Sub

    ''' <summary>
    ''' Same guards as the overload above, but this one also passes the connected sensor list; it is
    ''' used when a measurement reaches the Measured state.
    ''' </summary>
    Private Sub AdjustProfileIfNecessary(ByVal sensors As List(Of SensorType))
        If _model.SelectedMeasurement is Nothing OrElse _profileAdjuster Is Nothing Then
            Return
        End If
        If _model.Pair.Profile Is Nothing Then
            Return
        End If
        If _model.Pair.Profile.Id <> _profileAdjuster.Profile.Id Then
            Return
        End If
        _profileAdjuster.AdjustProfileToMeasurement(_model.SelectedMeasurement, sensors)
    End Sub
    
    Private Sub TryToAdjustProfileFromConnectedSensors()
        ' Unlike AdjustProfileIfNecessary, no selected measurement is required here; the profile
        ' is shaped from the connected sensors using the Average characteristic.
        If _profileAdjuster Is Nothing OrElse _model.Pair Is Nothing OrElse _model.Pair.Profile Is Nothing Then
            Return
        End If
        If _model.Pair.Profile.Id <> _profileAdjuster.Profile.Id Then
            Return
        End If
        Dim sensors As List(Of SensorType) = GetConnectedSensors()
        _profileAdjuster.AdjustProfileToSensors(sensors, MeasurementCharacteristic.Average)
    End Sub

    Private Function GetConnectedSensors() As List(Of SensorType)
        Dim sensors As New List(Of SensorType)()
        ' Returns an empty list when there is no device or no connected sensor info. Each flag is
        ' checked on its own, so several sensors can be returned, always in this fixed order.
        If _model.Device Is Nothing OrElse _model.Device.ConnectedSensorInfo Is Nothing OrElse _model.Device.ConnectedSensorInfo.Count = 0 Then
            Return sensors
        End If

        If _model.Device.IsIonChamberConnected Then
            sensors.Add(Devices.Sensors.IonChamber)
        End If
        If _model.Device.IsDoseDiodeConnected Then
            sensors.Add(Devices.Sensors.DoseDiode)
        End If
        If _model.Device.IsClampConnected Then
            sensors.Add(Devices.Sensors.mA)
        End If
        If _model.Device.IsMultiConnected Then
            sensors.Add(Devices.Sensors.Multi)
        End If
        If (_model.Device.IsLightmeterConnected) Then
            sensors.Add(Devices.Sensors.Light)
        End If
        Return sensors
    End Function

    Private Sub ModelSelectedMeasurementChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementChanged
        If Me.Model.Pair Is Nothing OrElse Me.Model.Pair.Measurement Is Nothing Then
            Return 
        End If
        ' A Ready measurement adjusts the profile to the measurement itself; a measurement in any
        ' other state falls back to the currently connected sensors.
        If Me.Model.Pair.Measurement.MeasurementState = MeasurementState.Ready Then
            AdjustProfileIfNecessary()
        Else
            TryToAdjustProfileFromConnectedSensors()
        End If
    End Sub

    Private Sub ModelSelectedMeasurementStateChangedWithEventArgs(ByVal sender As Object, ByVal e As MeasurementStateChangedEventArgs) Handles _model.SelectedMeasurementStateChangedWithEventArgs
         ' Ready adjusts to the measurement, and Measured also passes the connected sensors; every
         ' other new state is ignored.
         If e.NewState = MeasurementState.Ready Then
            AdjustProfileIfNecessary()
         ElseIf e.NewState = MeasurementState.Measured Then
            Dim sensors = GetConnectedSensors()
            AdjustProfileIfNecessary(sensors)
        End If
    End Sub

    Private disposedValue As Boolean

    ''' <summary>
    ''' Only the first call does any work, because disposedValue is set afterwards, so repeated
    ''' calls are no-ops. Removing the handlers stops the model from calling back into this
    ''' instance.
    ''' </summary>
    Protected Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The preview view model is disposed here and the model events are detached.
                _previewWaveViewModel.Dispose()
                RemoveHandler _model.DeviceConnectionStateChanged, AddressOf ModelDeviceConnectionStateChanged
                RemoveHandler _model.ProfileChanged, AddressOf ModelProfileChanged
                RemoveHandler _model.ProfileMeasurementItemsChanged, AddressOf ModelProfileMeasurementItemsChanged
                RemoveHandler _model.SelectedMeasurementChanged, AddressOf ModelSelectedMeasurementChanged
                RemoveHandler _model.SelectedMeasurementStateChangedWithEventArgs, AddressOf ModelSelectedMeasurementStateChangedWithEventArgs
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
