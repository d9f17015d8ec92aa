' Base for a settings menu entry whose options are keyed by a value of type T, with one concrete
' entry for unit position. Subclasses fill ValueDefinitions in InitValues, mapping each T to a
' label and an action. They pick the current option in InitSelectedValue by looking up the
' wrapper's stored value. The definitions are built once, and the selection is re-derived whenever
' the settings wrapper reports a change. Choosing a unit-position option broadcasts it through the
' messenger and stores it in the wrapper only when it differs.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Settings

    Public MustInherit Class SettingsEntry(Of T)
        Inherits SettingsEntry

        ''' <summary>
        ''' Filled only by InitValues; keys must be unique, since Dictionary.Add throws on a
        ''' duplicate.
        ''' </summary>
        Private ReadOnly _valueDefinitions As Dictionary(Of T, SettingsValue)
        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private _initialized As Boolean
        Private _lock As New Object()

        Protected MustOverride Sub InitValues()

        Protected ReadOnly Property ValueDefinitions As Dictionary(Of T, SettingsValue)
            Get
                ' StartInitValues sets the flag before calling InitValues, so InitValues can use
                ' this property without starting initialisation again.
                If Not _initialized Then
                    StartInitValues()
                End If
                Return _valueDefinitions
            End Get
        End Property

        Protected ReadOnly Property SettingsWrapper As SettingsWrapper
            Get
                Return _settingsWrapper
            End Get
        End Property

        Public Overrides ReadOnly Property Values As IEnumerable(Of SettingsValue)
            Get
                If Not _initialized Then
                    StartInitValues()
                End If
                Return _valueDefinitions.Values
            End Get
        End Property

        Protected Sub New(settingsWrapper As SettingsWrapper, header As String, messenger As IMessenger)
            MyBase.New(header, messenger)
            If settingsWrapper Is Nothing Then
                Throw New ArgumentNullException("settingsWrapper")
            End If
            _valueDefinitions = New Dictionary(Of T, SettingsValue)()
            _settingsWrapper = settingsWrapper
            AddHandler _settingsWrapper.SettingsWereChanged, AddressOf OnSettingsChangedInSettingsWrapper
            If Not _initialized Then
                ' Definitions are built before the first selection because InitSelectedValue looks
                ' its option up in ValueDefinitions.
                StartInitValues()
                InitSelectedValue()
            End If
        End Sub

        Private Sub OnSettingsChangedInSettingsWrapper(sender As Object, e As EventArgs)
            ' Only the selection is recomputed here; the option definitions stay as built.
            InitSelectedValue()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Detaches from the wrapper so its change event no longer calls into a disposed entry.
            RemoveHandler _settingsWrapper.SettingsWereChanged, AddressOf OnSettingsChangedInSettingsWrapper
            MyBase.Dispose(disposing)
        End Sub

        Private Sub StartInitValues()
            SyncLock _lock
                ' The flag is set before InitValues so the calls it makes to ValueDefinitions or
                ' Values do not re-enter initialisation.
                _initialized = True
                InitValues()
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Immutable pair of an option's display label and its associated action.
    ''' </summary>
    Public Class SettingsValue

        Private ReadOnly _label As String
        Private ReadOnly _command As Action

        Public ReadOnly Property Label As String
            Get
                Return _label
            End Get
        End Property

        Public ReadOnly Property Command As Action
            Get
                Return _command
            End Get
        End Property

        Public Sub New(label As String, command As Action)
            _label = label
            _command = command
        End Sub
    End Class

    Public Class UnitPositionSettingsEntry
        Inherits SettingsEntry(Of UnitPosition)

        Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
            MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_UnitPositionEntry_Title, messenger)
        End Sub

        Protected Overrides Sub InitValues()
            ValueDefinitions.Add(
                UnitPosition.AtHeader, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_UnitPositionEntry_OptionInHeader, AddressOf OnSetUnitPositionToHeader))

            ValueDefinitions.Add(
                UnitPosition.AtValue, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_UnitPositionEntry_OptionNextToValue, AddressOf OnSetUnitPositionToValue))
        End Sub

        Protected Overrides Sub InitSelectedValue()
            ' Throws KeyNotFoundException if the wrapper holds a position not added in InitValues;
            ' AtHeader and AtValue both resolve.
            SelectedValue = ValueDefinitions(SettingsWrapper.SelectedUnitPosition)
        End Sub

        Private Sub OnSetUnitPositionToValue()
            ' The message goes out on every choice, even a repeat. Only an actual change writes
            ' the wrapper and records telemetry. For example, choosing AtValue while AtValue is
            ' stored sends the message but tracks nothing.
            MyBase.MessengerInstance.Send(Of ChangeListViewUnitPositionMessage)(New ChangeListViewUnitPositionMessage(UnitPosition.AtValue))

            If Not SettingsWrapper.SelectedUnitPosition = UnitPosition.AtValue Then
                SettingsWrapper.SelectedUnitPosition = UnitPosition.AtValue
                Telemetry.Current.TrackEvent("App Setting Changed", "UnitPosition", "AtValue")
            End If
        End Sub

        Private Sub OnSetUnitPositionToHeader()
            ' Same pattern as OnSetUnitPositionToValue: always broadcast, write and track only on
            ' change.
            MyBase.MessengerInstance.Send(Of ChangeListViewUnitPositionMessage)(New ChangeListViewUnitPositionMessage(UnitPosition.AtHeader))

            If Not SettingsWrapper.SelectedUnitPosition = UnitPosition.AtHeader Then
                SettingsWrapper.SelectedUnitPosition = UnitPosition.AtHeader
                Telemetry.Current.TrackEvent("App Setting Changed", "UnitPosition", "AtHeader")
            End If
        End Sub
    End Class

End Namespace
