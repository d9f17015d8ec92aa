' Declares four app-menu message types on MVVM Light's MessageBase, none carrying data. Each type
' alone tells a receiver which menu action was requested.
Namespace Messages.Navigation
#Region "Menu Messages"

    Public Class ShowConnectionAppMenuMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase
    End Class


    Public Class ShowManualSettingsAppMenuMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase
    End Class


    Public Class GoToAppMenuPresetsTabMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase
    End Class


    Public Class ShowPresetsAppMenuMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase
    End Class


#End Region
End Namespace
