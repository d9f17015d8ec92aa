' Connection error states specific to Wi-Fi, including the case where no device was found.
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class WifiConnectionErrorState
    Inherits ConnectionErrorState

End Class

Public Class WifiConnectionNoDeviceFoundErrorState
    Inherits WifiConnectionErrorState
End Class
