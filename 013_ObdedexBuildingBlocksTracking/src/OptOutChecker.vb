' Decides whether usage statistics are switched off by combining an application-local opt-out
' setting with per-user and machine-wide registry values under one statistics subkey. Reads look
' at the current user first and fall back to the local machine only when the user hive gives no
' value. All writes go to the current user. The development flag uses the same lookup but ignores
' the local setting.
Imports Obdedex.BuildingBlocks.Tracking.Contract
Friend Class OptOutChecker
    Implements Obdedex.BuildingBlocks.Tracking.Contract.IHandleTheOptOut

#Region "CTOR"
    Public Sub New(ByVal registry As IWrapTheRegistry, ByVal localOptOut As IHoldOptOutSettings)
        _registry = registry
        _localOptOut = localOptOut

    End Sub
#End Region

    Public Property ApplicationOptOut As Boolean Implements IHandleTheOptOut.ApplicationOptOut
        Get
            Return _localOptOut.OptedOut
        End Get
        Set(ByVal value As Boolean)
            _localOptOut.OptedOut = value
        End Set
    End Property

    Function UserHasCompletelyOptedOut() As Boolean Implements IHandleTheOptOut.UserHasCompletelyOptedOut
        ' The local setting wins: when it is set, the registry is not read at all.
        If _localOptOut.OptedOut Then
            Return True
        End If

        Dim result As Boolean? = GetResult(OptOutValueKey)
        ' No value in either hive counts as not opted out.
        Return (result.HasValue AndAlso result.Value)
    End Function

    Private Function GetResult(ByVal keyValueName As String) As Boolean?
        ' For example, a user value of False and a machine value of True give False, because the
        ' user value exists.
        Dim result As Boolean? = GetResult(AddressOf _registry.CurrentUserOpenSubkey, keyValueName, StatisticsSubkey)

        If result Is Nothing Then
            result = GetResult(AddressOf _registry.LocalMachineOpenSubkey, keyValueName, StatisticsSubkey)
        End If

        Return result
    End Function

    Private Shared Function GetResult(ByVal openSubkey As Func(Of String, IWrapARegistryKey), ByVal keyValueName As String, ByVal subKeyName As String) As Boolean?
        ' Using skips disposal when openSubkey returns Nothing, and the next overload turns that
        ' into no result.
        Using key = openSubkey(subKeyName)
            Return GetResult(key, keyValueName)
        End Using
    End Function

    Private Shared Function GetResult(ByVal key As IWrapARegistryKey, ByVal keyValueName As String) As Boolean?
        If key Is Nothing Then
            Return Nothing
        End If

        ' Reads the value as a nullable Boolean with no default, so a missing value gives Nothing
        ' and triggers the machine-wide fallback.
        Return key.GetValue(keyValueName, Nothing)
    End Function

    Function UserHasOptedForDevelopment() As Boolean Implements IHandleTheOptOut.UserHasOptedForDevelopment
        Dim result As Boolean? = GetResult(OptForDevelopmentValueKey)
        Return (result.HasValue AndAlso result.Value)
    End Function

    Public Sub UserOptOut() Implements IHandleTheOptOut.UserOptOut
        Using key = _registry.CurrentUserCreateSubkey(StatisticsSubkey)
            key.SetValue(OptOutValueKey, True)
        End Using
    End Sub

    Public Sub UserOptIn() Implements IHandleTheOptOut.UserOptIn
        Using key = _registry.CurrentUserCreateSubkey(StatisticsSubkey)
            ' Writing False rather than deleting lets the user choice override a machine-wide
            ' True.
            key.SetValue(OptOutValueKey, False)
        End Using
    End Sub

    Public Sub ClearUserOptSetting() Implements IHandleTheOptOut.ClearUserOptSetting
        Using key = _registry.CurrentUserCreateSubkey(StatisticsSubkey)
            If key IsNot Nothing Then
                ' Removing the value lets the machine-wide setting decide again.
                key.DeleteValue(OptOutValueKey)
            End If
        End Using
    End Sub

    Public Sub OptInForDevelopment() Implements IHandleTheOptOut.OptInForDevelopment
        Using key = _registry.CurrentUserCreateSubkey(StatisticsSubkey)
            key.SetValue(OptForDevelopmentValueKey, True)
        End Using
    End Sub

    Public Sub OptOutFromDevelopment() Implements IHandleTheOptOut.OptOutFromDevelopment
        Using key = _registry.CurrentUserCreateSubkey(StatisticsSubkey)
            key.SetValue(OptForDevelopmentValueKey, False)
        End Using
    End Sub

    Public Const StatisticsSubkey As String = "Software\Obdedex\UsageStatistics"
    Public Const OptOutValueKey As String = "OptedOutComplete"
    Public Const OptForDevelopmentValueKey As String = "OptedForTest"
    Private ReadOnly _registry As IWrapTheRegistry
    Private ReadOnly _localOptOut As IHoldOptOutSettings
End Class
