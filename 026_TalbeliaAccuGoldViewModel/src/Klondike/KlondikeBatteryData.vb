' Holds a nugget's battery state for display, built either from a RawBatteryData, whose level text
' is parsed into KlondikeBatteryLevel, or from already typed values, and never changed afterward.
' ToString picks one localized resource string by priority, and Tooltip inserts that same string
' into a resource format, so the two always agree.
Imports System.ComponentModel
Imports Talbelia.Astatine.Klondike

Namespace Klondike
Public Class KlondikeBatteryData
    Private _batteryLevel As KlondikeBatteryLevel
    Private _batteryIsCharging As Boolean
    Private _batteryHasError As Boolean

    Public ReadOnly Property BatteryLevel() As KlondikeBatteryLevel
        Get
            Return _batteryLevel
        End Get
    End Property

    Public ReadOnly Property BatteryIsCharging() As Boolean
        Get
            Return _batteryIsCharging
        End Get
    End Property

    Public ReadOnly Property BatteryHasError() As Boolean
        Get
            Return _batteryHasError
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String
        Get
            Return String.Format(My.Resources.KlondikeResources.NuggetBatteryState_Tooltip, Me.ToString)
        End Get
    End Property

    ''' <summary>
    ''' The level text goes through ConvertBatteryLevel so unparsable input becomes Unknown instead
    ''' of throwing, while the two flags are copied as given.
    ''' </summary>
    Public Sub New(ByVal rawBatteryData As RawBatteryData)

        ConvertBatteryLevel(rawBatteryData.BatteryLevel)
        _batteryIsCharging = rawBatteryData.BatteryIsCharging
        _batteryHasError = rawBatteryData.BatteryHasError
    End Sub

    Private Sub ConvertBatteryLevel(ByVal input As String)
        Dim parsed As KlondikeBatteryLevel
        ' Nothing or text matching no member yields Unknown. A numeric string parses even when it
        ' names no member, and such a value reaches Case Else below and displays as an empty
        ' string.
        If [Enum].TryParse(Of KlondikeBatteryLevel)(input, parsed) Then
            _batteryLevel = parsed
        Else
            _batteryLevel = KlondikeBatteryLevel.Unknown
        End If
    End Sub


    Public Sub New(ByVal batteryLevel As KlondikeBatteryLevel, ByVal isCharging As Boolean, ByVal hasError As Boolean)
        _batteryLevel = batteryLevel
        _batteryIsCharging = isCharging
        _batteryHasError = hasError
    End Sub

    Public Overrides Function ToString() As String


        ' An error outranks charging, which outranks the level: a battery reporting HasError and
        ' IsCharging together shows only the error text.
        If _batteryHasError Then
            Return My.Resources.KlondikeResources.NuggetBatteryState_Error
        ElseIf _batteryIsCharging Then
            Return My.Resources.KlondikeResources.NuggetBatteryState_Charging
        Else
            Return GetDisplayNameFromEnum(_batteryLevel)
        End If
    End Function

    Private Shared Function GetDisplayNameFromEnum(ByVal value As KlondikeBatteryLevel) As String
        Dim result As String

        Select Case value
            Case KlondikeBatteryLevel.Unknown
                result = My.Resources.KlondikeResources.NuggetBatteryState_Unknown

            Case KlondikeBatteryLevel.VeryLow
                result = My.Resources.KlondikeResources.NuggetBatteryState_VeryLow

            Case KlondikeBatteryLevel.Low
                result = My.Resources.KlondikeResources.NuggetBatteryState_Low

            Case KlondikeBatteryLevel.Medium
                result = My.Resources.KlondikeResources.NuggetBatteryState_Medium

            Case KlondikeBatteryLevel.High
                result = My.Resources.KlondikeResources.NuggetBatteryState_High

            Case Else
                result = ""

        End Select

        Return result
    End Function
End Class
End Namespace
