Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.MeasuringSettings
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.AccuGold.ViewModel.ViewModels.Settings
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Xunit

''' <summary>
''' The settings menu's unit entries (over My.Settings), the manual settings sets (over 012's
''' index), as the locator builds them, and the device bar's optional settings.
''' </summary>
Public Class SettingsTests

    ''' <summary>The telemetry service as the program starts it, here sending nothing anywhere.</summary>
    Private Class SilentTelemetry
        Implements ITelemetryServiceApi
        Public Sub Start(appSecret As String) Implements ITelemetryServiceApi.Start
        End Sub
        Public Sub TrackEvent(name As String) Implements ITelemetryServiceApi.TrackEvent
        End Sub
        Public Sub TrackEvent(name As String, payload As Dictionary(Of String, String)) Implements ITelemetryServiceApi.TrackEvent
        End Sub
        Public Sub SetAnalyticsLevel(level As TelemetryLevel) Implements ITelemetryServiceApi.SetAnalyticsLevel
        End Sub
        Public Function GetAnalyticsLevel() As TelemetryLevel Implements ITelemetryServiceApi.GetAnalyticsLevel
            ' On an enum-typed return, Nothing yields the enum's zero value.
            Return Nothing
        End Function
    End Class

    Private Shared Function FormattedUnit() As String
        ' The dose is 0.001 Gy, so the expected units carry the milli prefix (mGy, or mR after
        ' switching).
        Dim dose As New MeasurementItem(New ValueOfDouble(0.001, 4, StandardUnits.Gray), New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice))
        ' Only the unit part is returned, so the assertions do not depend on number formatting.
        Return New FormatForValueOfNumeric().FormatToStringRepresentation(dose, CultureInfo.InvariantCulture).Unit
    End Function

    <Fact>
    Public Sub ChoosingADoseUnitChangesTheFormattedUnitAndIsStored()
        ' A do-nothing service is set only if no earlier test initialized telemetry, so an
        ' existing instance is never replaced.
        If Telemetry.Current Is Nothing Then Telemetry.Init(New SilentTelemetry())
        ' The test relies on entry.Values listing the units in this order. For example, Röntgen at
        ' index 1 picks the second value.
        Dim order = {DoseUnit.Gray, DoseUnit.Röntgen, DoseUnit.Sievert}
        ' The stored choice is read up front so the Finally block can restore the user's setting.
        Dim original = New NativeSettings().SelectedDoseUnit
        Dim messenger As New Messenger()
        Dim formatChanges = 0
        messenger.Register(Of UnitFormatChangedMessage)(Me, Sub(m) formatChanges += 1)

        Using entry As New DoseUnitSettingsEntry(New SettingsWrapper(New NativeSettings()), messenger)
            Try
                entry.SelectedValue = entry.Values.ElementAt(Array.IndexOf(order, DoseUnit.Röntgen))
                Assert.Equal("mR", FormattedUnit())
                ' A fresh NativeSettings reads the stored value, which shows the choice is
                ' persisted and not only held by the entry.
                Assert.Equal(DoseUnit.Röntgen, New NativeSettings().SelectedDoseUnit)

                entry.SelectedValue = entry.Values.ElementAt(Array.IndexOf(order, DoseUnit.Gray))
                Assert.Equal("mGy", FormattedUnit())
                Assert.Equal(DoseUnit.Gray, New NativeSettings().SelectedDoseUnit)
                ' Each of the two selections sends at least one UnitFormatChangedMessage, so the
                ' count is two or more.
                Assert.True(formatChanges >= 2)
            Finally
                entry.SelectedValue = entry.Values.ElementAt(Array.IndexOf(order, original))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ASettingsSetIsSavedAndReadBack()
        Dim directory = Path.Combine(Path.GetTempPath(), "AccuGoldSettingsSets_" & Guid.NewGuid().ToString("N"))
        Try
            ' The adapter may send from another thread, so a blocking queue lets the test wait for
            ' each list in arrival order.
            Dim lists As New BlockingCollection(Of List(Of MeasuringSettingsItem))
            Dim nextList = Function()
                               Dim list As List(Of MeasuringSettingsItem) = Nothing
                               ' TryTake waits up to 5000 ms before failing with this message.
                               Assert.True(lists.TryTake(list, 5000), "no settings set list arrived")
                               Return list
                           End Function
            Dim messenger As New Messenger()
            messenger.Register(Of UpdateMeasuringSettingsSetsMessage)(Me, Sub(m) lists.Add(m.Content))
            Dim adapter As New MeasuringSettingsAdapter(messenger, New MeasuringSettingsIndex(directory, New FileSystem()))
            ' Loading makes the adapter read the index. The new directory holds none yet, so the
            ' first list is empty.
            messenger.Send(New MainViewModelLoadedMessage())
            Assert.Empty(nextList())

            Dim high = YukonSettingsFactory.StandardTriggerLevelValues("High")
            messenger.Send(New AddMeasuringSettingsSetMessage(New List(Of (ItemType, ValueBase)) From {(ItemTypes.TriggerLevel, high)}, "Mammography"))
            ' After the add, the list carries exactly one set, which becomes the saved set.
            Dim saved = nextList().Single()

            ' The next program start reads it from the directory.
            Dim restarted As New Messenger()
            restarted.Register(Of UpdateMeasuringSettingsSetsMessage)(Me, Sub(m) lists.Add(m.Content))
            Dim readBackAdapter As New MeasuringSettingsAdapter(restarted, New MeasuringSettingsIndex(directory, New FileSystem()))
            restarted.Send(New MainViewModelLoadedMessage())
            Dim readBack = nextList().Single()

            Assert.Equal(saved.Id, readBack.Id)
            Assert.Equal("Mammography", readBack.Title)
            Dim expected = New YukonSettingsConverter().Convert(ItemTypes.TriggerLevel, high)
            ' The converted values and the read-back values differ in type, so both sides are
            ' compared as key=value strings in order.
            Assert.Equal(expected.Select(Function(x) x.Key & "=" & CStr(x.Value)), readBack.Settings.Select(Function(x) x.Key & "=" & x.Value.ToString()))
        Finally
            ' IO.Directory is spelled out because the local variable directory shadows the
            ' Directory class.
            If IO.Directory.Exists(directory) Then IO.Directory.Delete(directory, True)
        End Try
    End Sub

    <Fact>
    Public Sub ADamagedSettingsSetIndexDoesNotEndTheStart()
        Dim directory = Path.Combine(Path.GetTempPath(), "AccuGoldSettingsSets_" & Guid.NewGuid().ToString("N"))
        Try
            IO.Directory.CreateDirectory(directory)
            ' The index holds one set that has an Id and a Title and nothing else.
            File.WriteAllText(Path.Combine(directory, "MeasuringSettingsIndex.json"), "{""MeasuringSettings"":[{""Id"":""1"",""Title"":""Mammography""}]}")
            Dim messenger As New Messenger()
            Dim adapter As New MeasuringSettingsAdapter(messenger, New MeasuringSettingsIndex(directory, New FileSystem()))
            ' An exception leaving the async handler goes to the synchronization context: the
            ' program's dispatcher ends the program, xunit's fails this test.
            messenger.Send(New MainViewModelLoadedMessage())
            ' Keeps the adapter and its registration alive through the send.
            GC.KeepAlive(adapter)
        Finally
            If IO.Directory.Exists(directory) Then IO.Directory.Delete(directory, True)
        End Try
    End Sub

    <Fact>
    Public Sub TheOptionalSettingsOpenFromTheDeviceBarSendOnlyAChangeAndClose()
        Dim messenger As New Messenger()
        Dim sent As UpdateOptionalDeviceSettingsAndStartMeasuringMessage = Nothing
        messenger.Register(Of UpdateOptionalDeviceSettingsAndStartMeasuringMessage)(Me, Sub(m) sent = m)
        Dim menu As New KlondikeOptionalSettingsViewModel(messenger, New FileSystem())
        menu.ToggleVisibilityCommand.Execute(Nothing)
        Assert.True(menu.IsVisible)

        ' Applying with nothing changed sends no message.
        menu.ApplySettingsCommand.Execute(Nothing)
        Assert.Null(sent)
        ' Flipping the ExtraAl checkbox makes exactly one change to apply.
        menu.ExtraAlSettingsEntry.IsChecked = Not menu.ExtraAlSettingsEntry.IsChecked
        menu.ApplySettingsCommand.Execute(Nothing)
        ' The message carries the entry's selected value itself (Assert.Same), and exactly one
        ' ExtraAl pair.
        Assert.Same(menu.ExtraAlSettingsEntry.SelectedEntry.Value, sent.Settings.Single(Function(s) s.Item1 Is ItemTypes.ExtraAl).Item2)

        menu.CloseCommand.Execute(Nothing)
        Assert.False(menu.IsVisible)
    End Sub

    <Fact>
    Public Sub TheOptionalSettingsShowTheNoCalibrationAreaWhenTheDeviceGoesOffline()
        Dim messenger As New Messenger()
        Dim menu As New KlondikeOptionalSettingsViewModel(messenger, New FileSystem())
        Dim infos As New MeasurementItemCollection()
        ' A present Multi sensor, together with the Online state sent first, makes the calibration
        ' setting visible.
        infos.Add(New MeasurementItem(New ValueOfBoolean(True), New MeasurementItemIdentifierTriple(ItemTypes.SensorIsPresent, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice)))
        messenger.Send(New DeviceConnectionStateChangedMessage(ViewModels.Device.ConnectionStatus.Online))
        messenger.Send(New YukonDeviceInfoChangedMessage(New YukonDeviceInfos(infos)))
        Assert.True(menu.IsCalibrationSettingVisible)
        ' What a bound view shows: the value read again when PropertyChanged names it.
        Dim noCalibrationShown = menu.IsNoCalibrationVisible
        AddHandler menu.PropertyChanged, Sub(s, e) If e.PropertyName = NameOf(menu.IsNoCalibrationVisible) Then noCalibrationShown = menu.IsNoCalibrationVisible

        ' If going offline changed the value without raising PropertyChanged for it,
        ' noCalibrationShown would keep its earlier False and the assertion would fail.
        messenger.Send(New DeviceConnectionStateChangedMessage(ViewModels.Device.ConnectionStatus.Offline))
        Assert.True(noCalibrationShown)
        GC.KeepAlive(menu)
    End Sub

    <Fact>
    Public Sub AProfileChosenInThePresetsLibraryCanBeApplied()
        Dim messenger As New Messenger()
        ' Favorites are kept in the application settings through the wrapper.
        Dim favorites As New ProfileFavoritesAdapter(New SettingsWrapper(New NativeSettings()))
        Dim library As New ProfileTreeViewModel(Nothing, New FileSystem(), New InlineDispatcher(), favorites, messenger)
        ' The Ready device state alone is not expected to enable Apply; selecting a profile
        ' follows.
        messenger.Send(New YukonStateChangedMessage(YukonState.Ready))
        ' What a bound button shows: CanExecute, asked again when CanExecuteChanged is raised.
        Dim applyEnabled = library.ApplyCommand.CanExecute(Nothing)
        AddHandler library.ApplyCommand.CanExecuteChanged, Sub() applyEnabled = library.ApplyCommand.CanExecute(Nothing)

        ' The entry is built in memory, and no profile file is read.
        Dim profile As New ProfileTreeProfileEntry("p1", 0, "P1", "Profile 1", "p1.json", New Dictionary(Of String, (label As String, value As String)))
        library.SelectItemCommand.Execute(New ProfileTreeProfileViewModel(profile, favorites, New FileSystem()))

        ' applyEnabled is updated only through CanExecuteChanged, so this also checks that the
        ' event was raised after the selection.
        Assert.True(applyEnabled)
        GC.KeepAlive(library)
    End Sub
End Class
