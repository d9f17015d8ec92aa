' Backs a license-info command. It reads the machine and user license counts from the shared
' license store, shows them in a toast sent over the default messenger, and then, on a background
' task, converts payload licenses, renames the store's licenses and opens one Explorer window per
' license folder that has licenses. The counts are read once and drive both the message text and
' which folders open, which keeps the two consistent.
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Licensing
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast

Public Class LicenseInfoViewModel

  Public Sub New()
    ' The command is created once and exposed read-only, so bindings always see the same instance.
    _showLicenseInfoCommand = New RelayCommand(AddressOf ShowLicenseInfo)
  End Sub

#Region "Properties"
  Private ReadOnly _showLicenseInfoCommand As RelayCommand
  Public ReadOnly Property ShowLicenseInfoCommand As RelayCommand
    Get
      Return _showLicenseInfoCommand
    End Get
  End Property
#End Region

#Region "MessageBox"
  ''' <summary>
  ''' The counts are captured before the background conversion and renaming run, so the message
  ''' reflects the store as it was when the command fired.
  ''' </summary>
  Private Shared Sub ShowLicenseInfo()
    Dim store = ViewModelLocator.LicenseStore
    Dim machine As Integer = store.NumberOfLicensesInMachineStore
    Dim user As Integer = store.NumberOfLicensesInUserStore

    ShowMessage(GetMessage(machine, user), "License Info")

    OpenLicenseFolderAsync(store, machine, user)
  End Sub

  Private Shared Sub PopulatePayloadLicensesForFilename(ByVal licenseStore As LicenseStore)
    '
    ' convert ill determined MultisensorLicences to good MeasuremetLicences
    '
    Dim licenses As ReadOnlyLicenseCollection = licenseStore.Licenses
    ' The exact type comparison selects only objects whose runtime type is PayloadLicense;
    ' subclasses of it are excluded.
    Dim payloadLicensesQuery = From l In licenses Where l.GetType() = GetType(PayloadLicense)

    Dim payloadLicenses As New List(Of PayloadLicense)()
    For Each l As License In payloadLicensesQuery
      payloadLicenses.Add(CType(l, PayloadLicense))
    Next

    Devices.MultisensorLicenseConverter.Convert(payloadLicenses)

    '
    ' set proper name in license store
    '
    licenseStore.RenameLicenses()
  End Sub

  Private Shared Function GetMessage(ByVal nbMachine As Integer, ByVal nbUser As Integer) As String
    Dim message As String
    ' Example: machine 0 and user 3 gives "3 Licenses installed" with one window; user 2 and
    ' machine 1 reports the counts separately with two windows, matching OpenLicenseFolder.
    If (nbMachine = 0) AndAlso (nbUser = 0) Then
      message = "No licenses installed."
    ElseIf (nbMachine = 0) OrElse (nbUser = 0) Then
      message = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} Licenses installed. License folder was opened in an explorer window.", nbUser + nbMachine)
    Else
      message = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} User specific Licenses installed. {1} Machine specific Licenses installed. License folder was opened in two explorer windows.", nbUser, nbMachine)
    End If
    Return message
  End Function

  Private Shared Sub OpenLicenseFolderAsync(ByVal licenseStore As LicenseStore, ByVal nbMachine As Integer, ByVal nbUser As Integer)
    ' The lambda is cast to Action to pick that StartNew overload; the task is not awaited, so
    ' ShowLicenseInfo returns as soon as the toast is sent.
    System.Threading.Tasks.Task.Factory.StartNew(CType(
        Sub()
          PopulatePayloadLicensesForFilename(licenseStore)
          OpenLicenseFolder(licenseStore, nbMachine, nbUser)
        End Sub,
        Action))
  End Sub

  Private Shared Sub OpenLicenseFolder(ByVal licenseStore As LicenseStore, ByVal nbMachine As Integer, ByVal nbUser As Integer)
    Dim applicationName As String = licenseStore.ApplicationName
    Dim vendorName As String = licenseStore.VendorName

    If nbMachine > 0 Then
      ' Starting a process with a directory path opens that folder in the shell; a folder is
      ' opened only when its count is above zero.
      System.Diagnostics.Process.Start(Obdedex.BuildingBlocks.Licensing.LicenseStore.GetMachineDirectory(applicationName, vendorName))
    End If

    If nbUser > 0 Then
      System.Diagnostics.Process.Start(Obdedex.BuildingBlocks.Licensing.LicenseStore.GetUserDirectory(applicationName, vendorName))
    End If
  End Sub

#End Region


#Region "Toast"
  Private Shared Sub ShowMessage(ByVal msg As String, ByVal title As String)
    ' The title and message are joined with CRLF into one toast that stays visible until the user
    ' confirms it.
    Dim toast = New ToastInfo(title & vbCrLf & msg, ToastClosingMode.WithUserConfirmation())

    Dim message = New ShowToastMessage() With {
      .Toast = toast
    }

    ' The toast is shown only by whatever listener is registered with the default messenger for
    ' ShowToastMessage.
    Messenger.Default.Send(message)
  End Sub
#End Region

End Class
