' MessageBase carrying one file path string, assigned through the backing field of a read-only
' auto-property; it declares no other member.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.Journal
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Messages.Session

    Public Class OpenSessionFromFileMessage
        Inherits MessageBase

        Public Sub New(filePath As String)
            _FilePath = filePath
        End Sub
        Public ReadOnly Property FilePath As String

    End Class
End Namespace
