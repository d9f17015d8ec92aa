' Declares an MVVM Light message carrying one flag, fixed at construction and read as
' WithExpandedMenu.
Namespace Messages
Public Class ShowAppMenuMessage
    Inherits GalaSoft.MvvmLight.Messaging.MessageBase


    Public ReadOnly WithExpandedMenu As Boolean

    Public Sub New(expandedMenu As Boolean)
        Me.WithExpandedMenu = expandedMenu
    End Sub
End Class
End Namespace
