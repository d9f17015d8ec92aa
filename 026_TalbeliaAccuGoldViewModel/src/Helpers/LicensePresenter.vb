' Reports how many licenses are installed and opens their folders in the shell. ShowLicenseInfo
' unwraps the proxy store, reads the machine and user counts, and sends an info toast built from
' them. It then converts payload licenses and renames the store's licenses before opening one
' folder per non-empty scope. Stores that are not proxies get a fixed "No licenses found." toast.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Licensing
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.MeasurementFramework.Converters
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices
Imports System.Diagnostics
Imports System.Linq
Imports System.Globalization.CultureInfo

Namespace Helpers
    Public NotInheritable Class LicensePresenter

        Public Shared Sub ShowLicenseInfo(licenseStore As IStoreLicenses)
            Dim originalStore = GetLicenseStore(licenseStore)
            If originalStore IsNot Nothing Then
                Dim nbMachine = originalStore.NumberOfLicensesInMachineStore
                Dim nbUser = originalStore.NumberOfLicensesInUserStore
                ' The counts are read before the renaming step, and the toast is sent before any
                ' folder opens.
                ShowMessage(GetMessage(nbMachine, nbUser), "License Info")
                OpenLicenseFolderAsync(originalStore, nbMachine, nbUser)
            Else
                ShowMessage("No licenses found.", "License Info")
            End If
        End Sub

        Private Shared Function GetLicenseStore(licenseStore As IStoreLicenses) As LicenseStore
            ' TryCast gives Nothing for a null store or any other store type, so both end in the
            ' "No licenses found." toast.
            Dim store = TryCast(licenseStore, LicenseStoreProxy)
            If store IsNot Nothing Then
                Return store.OriginalStore
            End If
            Return Nothing
        End Function

        Private Shared Sub PopulatePayloadLicensesForFilename(licenseStore As LicenseStore)

            Dim licenses = licenseStore.Licenses
            ' This compares the exact runtime type, so subclasses of PayloadLicense are not
            ' selected.
            Dim payloadLicenses = (From l In licenses Where l.GetType() Is GetType(PayloadLicense))
            Dim payloads As New List(Of PayloadLicense)
            For Each l In payloadLicenses
                payloads.Add(DirectCast(l, PayloadLicense))
            Next
            Dim converter As New MultisensorLicenseConverter()
            converter.Convert(payloads)
            ' Renaming runs after the converter has processed the selected payload licenses, even
            ' when there were none.
            licenseStore.RenameLicenses()

        End Sub

        Private Shared Function GetMessage(nbMachine As Integer, nbUser As Integer) As String
            ' Worked cases: (0,0) gives the no-licenses text. (3,0) gives "3 Licenses installed"
            ' and one window. (2,1) lists 1 user and 2 machine licenses and two windows. Each case
            ' matches which folders OpenLicenseFolder opens.
            If nbMachine = 0 AndAlso nbUser = 0 Then
                Return "No licenses installed."
            ElseIf nbMachine = 0 OrElse nbUser = 0 Then
                Return $"{nbUser + nbMachine} Licenses installed. License folder was opened in an explorer window."
            End If
            Return $"{nbUser} User specific Licenses installed. {nbMachine} Machine specific Licenses installed. License folder was opened in two explorer windows."
        End Function

        Private Shared Sub OpenLicenseFolderAsync(licenseStore As LicenseStore, nbMachine As Integer, nbUser As Integer)
            PopulatePayloadLicensesForFilename(licenseStore)
            OpenLicenseFolder(licenseStore, nbMachine, nbUser)
        End Sub

        Private Shared Sub OpenLicenseFolder(licenseStore As LicenseStore, nbMachine As Integer, nbUser As Integer)
            Dim application = licenseStore.ApplicationName
            Dim vendor = licenseStore.VendorName
            If nbMachine > 0 Then
                ' Process.Start on a directory path lets the shell open it in a file browser
                ' window. Each folder opens only when its count is positive.
                Process.Start(Obdedex.BuildingBlocks.Licensing.LicenseStore.GetMachineDirectory(application, vendor))
            End If
            If nbUser > 0 Then
                Process.Start(Obdedex.BuildingBlocks.Licensing.LicenseStore.GetUserDirectory(application, vendor))
            End If
        End Sub

        Private Shared Sub ShowMessage(msg As String, title As String)
            ' This toast stays open until the user confirms it.
            Dim toastLicenseInfo = New ToastInfo(title, msg, ToastClosingMode.WithUserConfirmation())
            Dim msgLicenseInfo = New ShowToastMessage(toastLicenseInfo)
            Messenger.Default.Send(msgLicenseInfo)
        End Sub

        Private Sub New()
        End Sub

    End Class
End Namespace
