' Coarse connection states: offline, online, measuring and an init state.
Namespace ViewModels.Device

  Public Enum ConnectionStatus
    Offline
    Online
    Measuring
    Init
  End Enum

End Namespace
