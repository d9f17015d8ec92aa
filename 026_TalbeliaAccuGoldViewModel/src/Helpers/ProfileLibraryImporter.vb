' Replaces the installed profile library with the contents of a zip archive. On success it sends a
' message asking for the measurement profile library to be reloaded.
Imports GalaSoft.MvvmLight.Messaging

Imports System.IO.Abstractions
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers

Namespace Helpers

    Public Class ProfileLibraryImporter
        Implements IProfileLibraryImporter

        Private ReadOnly _messenger As IMessenger

        Public Sub New(messenger As IMessenger)
            _messenger = messenger
        End Sub

        Public Function ImportProfileLibrary(filePath As String, fileSystem As IFileSystem, zipFileReader As IReadZipFiles) As Boolean Implements IProfileLibraryImporter.ImportProfileLibrary
            Try
                'delete subfolder 'ProfileLibrary'
                If fileSystem.Directory.Exists(ResourcesPathHelper.ProfileLibraryPath) Then
                    fileSystem.Directory.Delete(ResourcesPathHelper.ProfileLibraryPath, True)
                End If

                zipFileReader.ExtractArchiveToLocation(filePath, ResourcesPathHelper.YukonResourcesPath)
            Catch ex As Exception
                ' Any exception from deleting or extracting yields False, and then no reload
                ' message is sent.
                Return False
            End Try

            _messenger.Send(New RequestUpdateMeasurementProfileLibraryMessage())
            Return True
        End Function

    End Class
End Namespace
