' Runs the interactive license import for a device view model. It disconnects the device if it can
' be disconnected, asks for a license file with an open-file dialog, adds that file to the license
' store, posts an auto-hiding success toast and reconnects. The decision to reconnect is made
' once, before disconnecting, and kept in a field. The final step reads that field, and so does
' the cancel path. Import errors are caught and shown in a message box instead of leaving
' ImportLicense.
Imports Obdedex.BuildingBlocks.Licensing

Imports System.Xml.Linq
Imports System.IO
Imports Obdedex.LogWrapper

Public Class LicenseImportAction

#Region "Fields"

    Private _deviceViewModel As DeviceViewModel
    Private _licenseStore As LicenseStore
    Private _licenseFile As String
    ''' <summary>
    ''' Set by GoOfflineIfNecessary from CanDisconnect before the disconnect, so it records whether
    ''' the device was connected when the import began; GoOnlineIfNecessary reads it.
    ''' </summary>
    Private _goOnlineAfterImport As Boolean

#End Region

#Region "Properties"

    Private _xmlFile As XDocument

    Private Shared ReadOnly Log As New Logger

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Both arguments are required; a missing one is logged and raises ArgumentNullException before
    ''' any field is assigned.
    ''' </summary>
    Public Sub New(deviceViewModel As DeviceViewModel, licenseStore As LicenseStore)

        If (deviceViewModel Is Nothing) Then
            Log.Warn("deviceViewModel missing")
            Throw New ArgumentNullException("deviceViewModell")
        End If

        If (licenseStore Is Nothing) Then
            Log.Warn("licenseStore missing")
            Throw New ArgumentNullException("licenseStore")
        End If

        _deviceViewModel = deviceViewModel
        _licenseStore = licenseStore
    End Sub

#End Region

#Region "Public Methods"

    Public Sub ImportLicense()
        Log.Trace("Enter")

        ' 1. Disconnect if necessary
        GoOfflineIfNecessary()

        ' 2. Get License File
        Dim dialog As New Microsoft.Win32.OpenFileDialog()
        dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        dialog.Filter = My.Resources.ViewModelResources.ImportLicenseFileFilter
        dialog.Title = My.Resources.ViewModelResources.ImportLicensesDialogTitle
        Dim result = dialog.ShowDialog()

        ' ShowDialog returns a nullable Boolean; no value and False both count as cancel, and the
        ' device is still reconnected if it was disconnected above.
        If Not result.HasValue OrElse result.Value = False Then
            ' Cancel.
            Log.Trace("Exit: Cancel")
            GoOnlineIfNecessary()
            Return
        End If

        _licenseFile = dialog.FileName

        ' 3. Import License
        ImportLicenseFile()

        ' 4. Yap!
        ShowSuccessMessage()

        ' 5. Session is now online
        GoOnlineIfNecessary()
        Log.Trace("Exit")
    End Sub

    Private Sub GoOfflineIfNecessary()
        Log.Trace("Enter")
        _goOnlineAfterImport = _deviceViewModel.CanDisconnect
        If (_deviceViewModel.CanDisconnect) Then
            Log.Trace("Disconnecting... AG")
            _deviceViewModel.Disconnect()
        End If
        Log.Trace("Exit")
    End Sub

    Private Sub ImportLicenseFile()
        Log.Trace("Enter")
        Try
            TryImportLicensesFile()
        Catch ex As Exception
            Log.WarnException("Import failed", ex)
            ' The exception is logged and its message is appended to the resource text on a new
            ' line; it is not rethrown, so ImportLicense goes on to its later steps.
            MsgBox(My.Resources.ViewModelResources.LicenseImportFailedDialogBody + vbCrLf + ex.Message, MsgBoxStyle.Exclamation, My.Resources.ViewModelResources.LicenseImportFailedDialogTitle)
        End Try
        Log.Trace("Exit")
    End Sub

    Private Sub TryImportLicensesFile()
        Log.Trace("Enter")

        ' Passes the chosen file path, the store's ApplicationName and a fixed vendor string.
        LicenseStore.Add(_licenseFile, _licenseStore.ApplicationName, "Talbelia")

        Log.Trace("Exit")
    End Sub

    Private Sub ShowSuccessMessage()
        Dim message = My.Resources.ViewModelResources.LicenseImportSuccessDialogBody
        Dim title = My.Resources.ViewModelResources.LicenseImportSuccessDialogTitle + vbCrLf + message
        Dim successToast As Toast.ToastSuccess = New Toast.ToastSuccess(title, Toast.ToastClosingMode.AutoHide)
        Dim msg = New Messages.ShowToastMessage() With {.Toast = successToast}
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(msg)
    End Sub

    Private Sub GoOnlineIfNecessary()
        Log.Trace("Enter")
        If (_goOnlineAfterImport And _deviceViewModel.CanConnect()) Then
            Log.Trace("Connecting...")
            _deviceViewModel.Connect()
        End If
        Log.Trace("Exit")
    End Sub

#End Region

End Class
