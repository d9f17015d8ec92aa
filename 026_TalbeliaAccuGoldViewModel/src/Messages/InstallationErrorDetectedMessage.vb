' Empty class with no base type beyond Object and no members.
Namespace Messages
    Public Class InstallationErrorDetectedMessage

    End Class
End Namespace
