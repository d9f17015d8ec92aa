Imports System.IO
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Xunit

Public Class TrackingTests

    Private Class Key
        Implements IWrapARegistryKey

        Public ReadOnly Values As New Dictionary(Of String, Boolean?)

        Public Function GetValue(name As String, defaultValue As Boolean?) As Boolean? Implements IWrapARegistryKey.GetValue
            ' A name that was never set, or was deleted, reads as the given default.
            Return If(Values.ContainsKey(name), Values(name), defaultValue)
        End Function

        Public Sub SetValue(keyName As String, value As Boolean?) Implements IWrapARegistryKey.SetValue
            Values(keyName) = value
        End Sub

        Public Sub DeleteValue(keyName As String) Implements IWrapARegistryKey.DeleteValue
            ' Dictionary.Remove returns False for a missing name instead of throwing, so deleting
            ' an unset value passes quietly.
            Values.Remove(keyName)
        End Sub

        Public Function GetSubKeyNames() As IEnumerable(Of String) Implements IWrapARegistryKey.GetSubKeyNames
            Return {}
        End Function

        Public Function OpenSubKey(subKeyName As String) As IWrapARegistryKey Implements IWrapARegistryKey.OpenSubKey
            Return Nothing
        End Function

        Public Function GetValue(Of T)(keyName As String) As T Implements IWrapARegistryKey.GetValue
            Return Nothing
        End Function

        Public Function GetValue(Of T)(keyName As String, defaultValue As T) As T Implements IWrapARegistryKey.GetValue
            Return defaultValue
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Every current-user create or open returns the same CurrentUser key whatever the name, so a
    ''' value written through one is seen through the other. The local-machine key is separate, and
    ''' classes root gives Nothing.
    ''' </summary>
    Private Class Registry
        Implements IWrapTheRegistry

        Public ReadOnly CurrentUser As New Key, LocalMachine As New Key

        Public Function CurrentUserCreateSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.CurrentUserCreateSubkey
            Return CurrentUser
        End Function

        Public Function CurrentUserOpenSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.CurrentUserOpenSubkey
            Return CurrentUser
        End Function

        Public Function LocalMachineOpenSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.LocalMachineOpenSubkey
            Return LocalMachine
        End Function

        Public Function ClassesRootOpenSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.ClassesRootOpenSubkey
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Opt-out flag handed to the checker; it starts False and the tests never set it.
    ''' </summary>
    Private Class LocalSetting
        Implements IHoldOptOutSettings

        Public Property OptedOut As Boolean Implements IHoldOptOutSettings.OptedOut
    End Class

    <Fact>
    Public Sub StoppingTheTrackerReportsEachRegisteredFeatureOnce()
        Dim out As New StringWriter()
        ' The tracker writes each event as a line to this writer, which the assertion reads back.
        Using tracker As New ConsoleTracker(out)
            Dim features = tracker.FeatureTracker()
            features.RegisterFeature("List", "Copy")
            features.RegisterFeature("ConnectionRequest", "USB")
            features.SetFeatureUsed("List", "Copy")
            ' "Comment" was never registered, and the expected output has no line for it.
            features.SetFeatureUsed("Comment", "Changed")

            tracker.StopTracking()
            ' The feature lines appear once, before the first "StopTracking", while each stop
            ' writes its own "StopTracking". Disposing the tracker adds no line.
            tracker.StopTracking()
        End Using

        ' RemoveEmptyEntries drops the empty piece after the last line break.
        Assert.Equal({"Feature_List.Copy.used", "Feature_ConnectionRequest.USB.notUsed", "StopTracking", "StopTracking"},
                     out.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub UserOptOutAndOptInOverrideTheMachineWideChoice()
        Dim registry As New Registry()
        Dim checker As IHandleTheOptOut = New OptOutChecker(registry, New LocalSetting())
        ' With no values in either key, the user is not opted out.
        Assert.False(checker.UserHasCompletelyOptedOut())

        ' A machine-wide opt-out counts until the user opts in; clearing the user setting lets the
        ' machine value apply again.
        registry.LocalMachine.SetValue(OptOutChecker.OptOutValueKey, True)
        Assert.True(checker.UserHasCompletelyOptedOut())
        checker.UserOptIn()
        Assert.False(checker.UserHasCompletelyOptedOut())
        checker.ClearUserOptSetting()
        Assert.True(checker.UserHasCompletelyOptedOut())

        registry.LocalMachine.DeleteValue(OptOutChecker.OptOutValueKey)
        ' Once the machine value is gone, a user opt-out on its own is enough.
        checker.UserOptOut()
        Assert.True(checker.UserHasCompletelyOptedOut())
    End Sub

    <Fact>
    Public Sub ApplicationOptOutWinsOverAUserOptIn()
        Dim registry As New Registry()
        Dim checker As IHandleTheOptOut = New OptOutChecker(registry, New LocalSetting())
        checker.UserOptIn()

        ' The application flag makes the result True even though the user opted in.
        checker.ApplicationOptOut = True

        Assert.True(checker.UserHasCompletelyOptedOut())
    End Sub
End Class
