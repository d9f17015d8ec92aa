' Requests showing a profile in the profile library, identified by ProfileId, a read-only public
' field.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class ViewProfileInProfileLibraryMessage : Inherits MessageBase
    Public Sub New(profileId As String)
        Me.ProfileId = profileId
    End Sub

    Public ReadOnly ProfileId As String
End Class
End Namespace
