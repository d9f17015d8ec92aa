Namespace ViewModels.Device.Connection
  ''' <summary>
  ''' Offline is value 0 and therefore the default of an unset field. OfflineError is declared last
  ''' and must be set explicitly.
  ''' </summary>
  Public Enum ConnectionIconState

        ''' <summary>
        ''' Not connected, we wait for device
        ''' </summary>
        Offline

    ''' <summary>
    ''' Connecting sn established, we communicate with the device
    ''' </summary>
    Connecting

    ''' <summary>
    ''' Connection successfully estaqblished and communicating
    ''' </summary>
    Connected

    ''' <summary>
    ''' When user calls Disconnect..we wait for when disconnection is finished
    ''' </summary>
    Disconnecting

    ''' <summary>
    ''' Connection could not be established Try again button is enabled
    ''' </summary>
    OfflineError

  End Enum
End Namespace
