' Lets the user pick a license file and adds it to the license store under the store's application
' name, pausing any open device connection meanwhile. Import asks through the messenger for the
' connection to be closed before the add and reopened afterwards. Success shows a toast that hides
' itself, and failure shows a message box with the exception text.
Imports GalaSoft.MvvmLight.Messaging
Imports Microsoft.Win32
Imports Obdedex.BuildingBlocks.Licensing
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices

Namespace Helpers
    Public NotInheritable Class LicenseImporter
        Public Shared Sub Import(licenseStore As IStoreLicenses, deviceIsOnline As Boolean)
            ' A missing store ends the import before any dialog is shown.
            If licenseStore Is Nothing Then
                Return
            End If
            Dim dialog As New OpenFileDialog() With {
                   .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                   .Filter = ViewModelResources.ImportLicenseFileFilter,
                   .Title = ViewModelResources.ImportLicensesDialogTitle
               }
            Dim ok = dialog.ShowDialog()
            ' ShowDialog returns a nullable result, and both no value and False count as cancel,
            ' so the connection is never touched.
            If Not ok.HasValue OrElse Not ok.Value Then
                Return
            End If
            Dim wasOnline As Boolean = GoOfflineIfNecessary(deviceIsOnline)
            Dim licenseFile = dialog.FileName
            Try
                ' The store is used only for its application name; the file goes through the
                ' shared static Add with a fixed vendor name.
                Obdedex.BuildingBlocks.Licensing.LicenseStore.Add(licenseFile, licenseStore.ApplicationName, "Talbelia")
                ShowSuccessMessage()
            Catch ex As Exception
                MsgBox(ViewModelResources.LicenseImportFailedDialogBody & vbCrLf & ex.Message,
                                MsgBoxStyle.Exclamation,
                                ViewModelResources.LicenseImportFailedDialogTitle)
            End Try
            ' This runs after the Try block, so the reopen request is sent even when the add
            ' threw.
            GoOnlineIfNecessary(wasOnline)
        End Sub

        Private Shared Function GoOfflineIfNecessary(deviceIsOnline As Boolean) As Boolean
            If deviceIsOnline Then
                Messenger.Default.Send(New RequestCloseDeviceConnectionMessage)
                Return True
            End If
            Return False
        End Function

        Private Shared Sub GoOnlineIfNecessary(wasOnline As Boolean)
            If wasOnline Then
                Messenger.Default.Send(New RequestOpenDeviceConnectionMessage())
            End If
        End Sub

        Private Shared Sub ShowSuccessMessage()
            ' The toast closes itself after 4000 ms, which is four seconds.
            Dim toast = New ToastSuccess(ViewModelResources.LicenseImportSuccessDialogTitle, ViewModelResources.LicenseImportSuccessDialogBody, ToastClosingMode.AutoHide()) With {
                    .AutoHideTimeoutInMilliSeconds = 4000
                }
            Dim msg = New ShowToastMessage(toast)
            Messenger.Default.Send(msg)
        End Sub

        Private Sub New()
        End Sub

    End Class
End Namespace
