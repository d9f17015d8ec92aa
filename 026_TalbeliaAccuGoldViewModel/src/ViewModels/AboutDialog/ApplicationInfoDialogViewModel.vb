' Backs an application info dialog. At construction it fills the product name, version strings and
' FTDI driver version, or fixed placeholders in design mode. It also exposes commands that copy
' version and license details to the clipboard or export logs to a file the user picks. Each
' command reports its result as a toast sent through the MVVM Light default messenger. After a
' successful copy or export, the dialog is closed by message and Cleanup runs, which also cleans
' up the update checker. Dispose releases that checker.
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices

Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices

Imports System.Text
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Namespace ViewModels.AboutDialog

    Public Class ApplicationInfoDialogViewModel
        Inherits GalaSoft.MvvmLight.ViewModelBase
        Implements IDisposable

        ''' <summary>
        ''' Shared logger named after this class; only the log export failure path writes to it.
        ''' </summary>
        Private Shared ReadOnly Log As New Logger(GetType(ApplicationInfoDialogViewModel).Name)

        ''' <summary>
        ''' These backing fields are assigned only on the constructor path and raise no change
        ''' notification, so bindings see whatever was set before the view reads them.
        ''' </summary>
        Private _productName As String
        Private _applicationVersion As String
        Private _applicationVersionNumber As String
        Private _applicationVersionTooltip As String
        Private _ftdiDriverVersion As String

        ''' <summary>
        ''' Required license store, checked for Nothing in the constructor and read only when
        ''' license details are copied.
        ''' </summary>
        Private ReadOnly _licenseStore As IStoreLicenses

        Public ReadOnly Property ProductName As String
            Get
                Return _productName
            End Get
        End Property

        Public ReadOnly Property ApplicationVersion As String
            Get
                Return _applicationVersion
            End Get
        End Property

        Public ReadOnly Property ApplicationVersionNumber As String
            Get
                Return _applicationVersionNumber
            End Get
        End Property

        Public ReadOnly Property FtdiDriverVersion As String
            Get
                Return _ftdiDriverVersion
            End Get
        End Property

        ''' <summary>
        ''' gets the relay command to copy information into the clipboard
        ''' </summary>
        ''' <value>copy info to clipboard command</value>
        ''' <returns>copy info to clipboard command</returns>
        Public ReadOnly Property CopyInfoToClipboardCommand As RelayCommand

        ''' <summary>
        ''' gets the relay command to export logs
        ''' </summary>
        ''' <value>export logs command</value>
        ''' <returns>export logs command</returns>
        Public ReadOnly Property ExportLogsCommand As RelayCommand

        ''' <summary>
        ''' Created in the constructor before the data is loaded; Cleanup cleans it up and Dispose
        ''' disposes it.
        ''' </summary>
        Private _updateCheckViewModel As UpdateChecker

        Public ReadOnly Property UpdateCheckViewModel As UpdateChecker
            Get
                Return _updateCheckViewModel
            End Get
        End Property

        Public ReadOnly Property ApplicationVersionTooltip As String
            Get
                Return _applicationVersionTooltip
            End Get
        End Property

        Private ReadOnly _websiteAccessor As WebsiteAccessor

        Public ReadOnly Property WebsiteAccessor As WebsiteAccessor
            Get
                Return _websiteAccessor
            End Get
        End Property

        ''' <summary>
        ''' Recomputed on every read and formatted with the current culture.
        ''' </summary>
        Public ReadOnly Property CurrentYear As String
            Get
                Return Now.Year.ToString(Globalization.CultureInfo.CurrentCulture)
            End Get
        End Property

        ''' <summary>
        ''' Order matters: the store is validated before any other setup, and the update checker and
        ''' commands exist in both modes. Only the data source differs, with design mode getting
        ''' fixed strings instead of reading assemblies and the driver.
        ''' </summary>
        Public Sub New(licenseStore As IStoreLicenses)

            If licenseStore Is Nothing Then
                Throw New ArgumentNullException(NameOf(licenseStore))
            End If

            _licenseStore = licenseStore

            _websiteAccessor = New WebsiteAccessor()

            InitUpdateCheckViewModel()

            InitCommands()

            If IsInDesignMode Then
                InitDesignTime()
            Else
                Init()
            End If

        End Sub

        Private Sub InitCommands()
            _copyInfoToClipboardCommand = New RelayCommand(AddressOf OnCopyInfoToClipboard)
            _exportLogsCommand = New RelayCommand(AddressOf OnExportLogs)
        End Sub

        Private Sub InitDesignTime()
            _productName = "Accu-Gold 2"
            _applicationVersion = "Version 9.99.99"
            _applicationVersionNumber = "9.99.99"
            _ftdiDriverVersion = "Driver Version 9.99.99"
        End Sub

        Private Sub Init()
            SetProductName()
            SetProductVersion()
            SetFtdiDriverVersion()
        End Sub

        Private Sub InitUpdateCheckViewModel()
            _updateCheckViewModel = New UpdateChecker()
        End Sub

        ''' <summary>
        ''' Also runs from OnClose after a successful copy or export, so the update checker is
        ''' cleaned up whenever the dialog closes through these commands.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MyBase.Cleanup()

            UpdateCheckViewModel.Cleanup()

        End Sub

        Private Sub SetProductName()
            _productName = My.Application.Info.ProductName
        End Sub

        Private Sub SetProductVersion()

            ' GetEntryAssembly can return Nothing when the process was not started from a managed
            ' executable, so the executing assembly serves as the fallback.
            Dim asm As Assembly = Assembly.GetEntryAssembly()
            If asm Is Nothing Then
                asm = Assembly.GetExecutingAssembly()
            End If
            Dim ver As Version = asm.GetName().Version
            Dim sVer As String = String.Format(Globalization.CultureInfo.InvariantCulture, "{0}.{1}.{2}.{3}", ver.Major, ver.Minor, ver.Build, ver.Revision)

            ' The product version comes from the file's version resource, not the assembly
            ' version. It is stored unchanged as the number and inserted into the localized label.
            Dim productVersion = FileVersionInfo.GetVersionInfo(asm.Location).ProductVersion

            _applicationVersionNumber = productVersion
            _applicationVersion = String.Format(My.Resources.ViewModelResources.LabelApplicationVersion, productVersion)
            _applicationVersionTooltip = "Build " + sVer
        End Sub

        Private Sub SetFtdiDriverVersion()

            ' A null or empty driver version is replaced by the localized unknown label before
            ' formatting, so the display string always has a value.
            Dim version As String = LastSensorAndDeviceSerial.Create().FtdiDriverVersion
            If String.IsNullOrEmpty(version) Then
                version = My.Resources.ViewModelResources.LabelFtdiUnkown
            End If

            _ftdiDriverVersion = String.Format(My.Resources.ViewModelResources.LabelFtdiDriverVersion, version)

        End Sub

        ''' <summary>
        ''' Closing and the success toast run only after the copy returns. Any exception from the
        ''' copy, the close or the toast shows the failure toast instead and is not logged.
        ''' </summary>
        Private Sub OnCopyInfoToClipboard()
            Try
                TryCopyInfoToClipboard()

                OnClose()
                ShowCopyInfoToClipboardSucceeded()
            Catch ex As Exception
                ShowCopyInfoToClipboardFailed()
            End Try
        End Sub

        Private Sub OnExportLogs()
            ' The flag keeps the closing and success toast outside the Try, so a failure there is
            ' not reported as an export error. Cancelling the save dialog leaves it False, which
            ' means no toast and the dialog stays open.
            Dim bLogsSaved As Boolean = False
            Try
                Dim dialog As New Microsoft.Win32.SaveFileDialog() With {
                    .Title = "Export Accu-Gold Logs",
                    .FileName = "Accu-Gold_Logs.zip"
                }

                ' ShowDialog returns a nullable Boolean, and a Nothing result is treated like a
                ' cancel here.
                If dialog.ShowDialog() Then
                    Dim exporter As New LogExporter()

                    exporter.ExportLogs(dialog.FileName)
                    bLogsSaved = True
                End If
            Catch ex As Exception
                Log.Log(LogLevel.[Error], ex, "Error during export of logs.")
                Dim toast As New ToastFail(My.Resources.ViewModelResources.Toast_ExportLogsError_Title, ToastClosingMode.AutoHide())
                Messenger.Default.Send(New ShowToastMessage(toast))
            End Try

            If bLogsSaved Then
                OnClose()
                Dim toast As New ToastSuccess(My.Resources.ViewModelResources.Toast_ExportLogsSuccess_Title, ToastClosingMode.AutoHide())
                Messenger.Default.Send(New ShowToastMessage(toast))
            End If
        End Sub

        Private Sub TryCopyInfoToClipboard()
            ' The text holds the assembly versions first and then one line per converted license.
            ' The clipboard is cleared before the new text is set.
            Dim versions As New StringBuilder()

            AddVersionInfo(versions)

            AddInstalledLicenses(versions)

            Dim clipboardWrapper As New ClipboardWrapper()
            clipboardWrapper.Clear()
            clipboardWrapper.SetText(versions.ToString())
        End Sub

        Private Sub OnClose()
            ' The close message is sent before Cleanup, so whatever handles it runs while the view
            ' model is still intact.
            Messenger.Default.Send(New Navigation.CloseApplicationInfoDialogMessage())
            Cleanup()
        End Sub

        Private Shared Sub ShowCopyInfoToClipboardSucceeded()
            Dim toast As New ToastSuccess(My.Resources.ViewModelResources.InfosToClipboardDialogBody, ToastClosingMode.AutoHide())
            Dim msg As New ShowToastMessage(toast)
            Messenger.Default.Send(Of ShowToastMessage)(msg)
        End Sub

        Private Shared Sub ShowCopyInfoToClipboardFailed()
            Dim toast As New ToastFail(My.Resources.ViewModelResources.PasteFailedDialogTitle, My.Resources.ViewModelResources.PasteFailedDialogBody, ToastClosingMode.AutoHide())
            Dim msg As New ShowToastMessage(toast)
            Messenger.Default.Send(Of ShowToastMessage)(msg)
        End Sub

        Private Shared Sub AddVersionInfo(versions As StringBuilder)
            ' Reads the executing assembly rather than the entry assembly, so this line can differ
            ' from the ApplicationVersion property.
            Dim asm As Assembly = Assembly.GetExecutingAssembly()
            versions.AppendLine("Application Version: " & asm.GetName().Version.ToString())

            Dim assemblies As Assembly() = AppDomain.CurrentDomain.GetAssemblies()
            For Each assembly As Assembly In assemblies
                versions.Append(assembly.GetName().Name)
                versions.Append(": ")
                versions.AppendLine(assembly.GetName().Version.ToString())
            Next

        End Sub

        Private Sub AddInstalledLicenses(versions As StringBuilder)
            Dim badLicensesCount As Integer = _licenseStore.BadLicenses.Count

            ' Only good licenses of type PayloadLicense are converted and listed.
            Dim payloadLicenses As IEnumerable(Of PayloadLicense) = _licenseStore.GoodLicenses.OfType(Of PayloadLicense)()

            Dim converter = New MultisensorLicenseConverter()
            Dim allLicenses = converter.Convert(payloadLicenses)

            For Each license In allLicenses
                AddSingleLicenseInfo(license, versions)
            Next
        End Sub

        Private Shared Sub AddSingleLicenseInfo(license As IMultisensorCalibrationHeaderVersion1, versions As StringBuilder)

            Dim type As String = "Accu-Gold License"

            ' KVStackCalibrationDTO is tested first, so an object that also implements
            ' IMultisensorCorrectionBase is labelled as a calibration license. Anything matching
            ' neither keeps the default label.
            If TypeOf (license) Is KVStackCalibrationDTO Then
                type = "Multi-Sensor Calibration License"
            ElseIf TypeOf license Is IMultisensorCorrectionBase Then
                type = "Multi-Sensor Correction License"
            End If

            ' The type (argument 7) leads the line, and all values, including the issue date, use
            ' the invariant culture. A line reads like "Multi-Sensor Calibration License: Label X,
            ' Sensor S, Digitizer D, ...".
            versions.AppendFormat(Globalization.CultureInfo.InvariantCulture,
                                  "{7}: Label {0}, Sensor {1}, Digitizer {2}, Modality {3}, Anode/Filter {4}/{5}, Issue Date {6}" & vbCrLf,
                                      license.Name, license.SensorSerial, license.DigitizerSerial, license.Modality, license.AnodeMaterial,
                                      license.FilterMaterial, license.IssueDate, type)
        End Sub

        ' IDisposable
        Private _isDisposed As Boolean

        ''' <summary>
        ''' Disposes the update checker only on the first call with disposing True. The flag is set
        ''' even when disposing is False.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    ' Free other state (managed objects).
                    _updateCheckViewModel.Dispose()
                End If
            End If
            _isDisposed = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class


End Namespace
