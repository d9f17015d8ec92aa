Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts


''' <summary>
'''     Data type to contain information about the battery.
''' App represents of state of battery.
''' </summary>
Public Class YukonBatteryData

    Private _batteryLevel As YukonBatteryLevel
    Private _batteryIsCharging As Boolean
    Private _batteryHasError As Boolean

    ''' <summary>
    '''     Battery level
    ''' </summary>
    ''' <value>The level of the battery.</value>
    Public ReadOnly Property BatteryLevel As YukonBatteryLevel
        Get
            Return _batteryLevel
        End Get
    End Property

    ''' <summary>
    '''     Battery is charging
    ''' True if Battery is charging</summary>
    ''' <value>The is charging.</value>
    Public ReadOnly Property BatteryIsCharging As Boolean
        Get
            Return _batteryIsCharging
        End Get
    End Property

    ''' <summary>
    '''     Battery has an error
    ''' True if Battery is having error.</summary>
    ''' <value>The has error.</value>
    Public ReadOnly Property BatteryHasError As Boolean
        Get
            Return _batteryHasError
        End Get
    End Property

    Public ReadOnly Property Tooltip As String
        Get
            ' Built from ToString, so the error and charging states replace the level in the
            ' tooltip text.
            Return String.Format(My.Resources.DeviceStrings.T3BatteryState_Tooltip, ToString())
        End Get
    End Property


    ''' <summary>
    ''' The level arrives as text, while the charging and error flags are copied unchanged.
    ''' </summary>
    Public Sub New(rawBatteryData As RawBatteryData)
        ConvertBatteryLevel(rawBatteryData.BatteryLevel)

        _batteryIsCharging = rawBatteryData.BatteryIsCharging
        _batteryHasError = rawBatteryData.BatteryHasError

    End Sub

    Private Sub ConvertBatteryLevel(input As String)

        ' Any text that is not a YukonBatteryLevel member name, including Nothing or empty,
        ' makes TryParse fail and falls back to Unknown.
        If Not [Enum].TryParse(input, _batteryLevel) Then
            _batteryLevel = YukonBatteryLevel.Unknown
        End If
    End Sub

    ''' <summary>
    '''     Initializes a new instance of the <see cref="YukonBatteryData" /> class.
    ''' </summary>
    ''' <param name="batteryLevel">The battery level.</param>
    ''' <param name="isCharging">if set to <c>true</c> [is charging].</param>
    ''' <param name="hasError">if set to <c>true</c> [has error].</param>
    Public Sub New(ByVal batteryLevel As YukonBatteryLevel, ByVal isCharging As Boolean, ByVal hasError As Boolean)
        ' The level is stored as given, so an undefined enum value reaches the empty-string
        ' case in GetDisplayNameFromEnum.
        _batteryLevel = batteryLevel
        _batteryIsCharging = isCharging
        _batteryHasError = hasError
    End Sub


    ''' <summary>
    ''' An error takes precedence over charging, and charging over the level, so a charging
    ''' battery with an error shows only the error text.
    ''' </summary>
    Public Overrides Function ToString() As String
        If (BatteryHasError) Then
            Return My.Resources.DeviceStrings.T3BatteryState_Error
        Else
            If (BatteryIsCharging) Then
                Return My.Resources.DeviceStrings.T3BatteryState_Charging
            Else
                Return GetDisplayNameFromEnum(BatteryLevel)
            End If
        End If

    End Function


    ''' <summary>Converts a battery level to a displayable string</summary>
    ''' <param name="value">Battery level as an enum</param>
    ''' <returns>The translated string for that battery level</returns>
    Private Shared Function GetDisplayNameFromEnum(ByVal value As YukonBatteryLevel) As String
        Select Case value
            Case YukonBatteryLevel.Unknown
                Return My.Resources.DeviceStrings.T3BatteryState_Unknown
            Case YukonBatteryLevel.VeryLow
                Return My.Resources.DeviceStrings.T3BatteryState_VeryLow
            Case YukonBatteryLevel.Low
                Return My.Resources.DeviceStrings.T3BatteryState_Low
            Case YukonBatteryLevel.Medium
                Return My.Resources.DeviceStrings.T3BatteryState_Medium
            Case YukonBatteryLevel.High
                Return My.Resources.DeviceStrings.T3BatteryState_High
            ' Values outside the five listed levels display as an empty string rather than
            ' throwing.
            Case Else
                Return String.Empty
        End Select
    End Function

End Class
