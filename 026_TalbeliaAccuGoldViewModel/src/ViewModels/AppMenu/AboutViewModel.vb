' Backs the About screen: it exposes the product name, several version strings, the FTDI driver
' version and a multi-line summary of dependency versions, plus commands for update checks,
' clipboard copy, log export, the raw-data folder and the privacy policy. The constructor builds
' the commands and creates the first UpdateChecker. It subscribes to
' ProfileLibraryImportFinishedMessage so the version summary is rebuilt after an import. It then
' fills the fields either with designer placeholders or with real values. Copy and export call
' Cleanup only on success, before their success toast goes out through Messenger.Default. Dispose
' releases the current UpdateChecker, while refresh cleans up and disposes each checker it
' replaces.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper
Imports Microsoft.Win32
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices

Namespace ViewModels.AppMenu

    Public Class AboutViewModel
        Inherits ViewModelBase
        Implements IDisposable

        ''' <summary>
        ''' Read from the local clock on every access; being Shared, it never raises change
        ''' notification.
        ''' </summary>
        Public Shared ReadOnly Property CurrentYear() As String
            Get
                Return Now().Year.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        Public ReadOnly Property RefreshVersionUpdateStatus As RelayCommand
        Public ReadOnly Property CopyInfoToClipboardCommand As RelayCommand
        Public ReadOnly Property ExportLogsCommand As RelayCommand
        Public ReadOnly Property OpenRawDataFolderCommand As RelayCommand
        Public ReadOnly Property OpenPrivacyStatementCommand As ICommand

        Private ReadOnly _processStarter As IStartAProcess
        Private _updateCheckViewModel As UpdateChecker
        ''' <summary>
        ''' InitUpdateCheckViewModel runs before the commands are created, so UpdateCheckViewModel
        ''' is never Nothing once construction finishes.
        ''' </summary>
        Public Sub New(processStarter As IStartAProcess, messenger As IMessenger)
            MyBase.New(messenger)

            _processStarter = processStarter
            _WebsiteAccessor = New WebsiteAccessor()
            InitUpdateCheckViewModel()
            _CopyInfoToClipboardCommand = New RelayCommand(AddressOf OnCopyInfoToClipboard)
            _ExportLogsCommand = New RelayCommand(AddressOf OnExportLogs)
            _RefreshVersionUpdateStatus = New RelayCommand(AddressOf OnRefreshVersionStatus)
            _OpenRawDataFolderCommand = New RelayCommand(AddressOf OnOpenRawDataFolder)
            ' Resolved against the folder of this assembly, not the entry assembly, so the PDF
            ' must sit in a SetupContent subfolder next to this DLL.
            Dim privacyPolicyGuideFilepath As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\SetupContent\Accu-Gold 3 privacy policy.pdf"
            ' The close callback is a no-op; open failures go to HandleExceptionsFromFileOpening
            ' instead of propagating.
            _OpenPrivacyStatementCommand = New OpenFileMenuAction(privacyPolicyGuideFilepath, _processStarter, (Sub() Return), AddressOf HandleExceptionsFromFileOpening, "OpenPrivacyPolicy")

            ' SetProductVersion also rebuilds ApplicationVersionDetails, which reloads the profile
            ' tree, so the "Profile Library" line shows the newly imported version.
            MessengerInstance.Register(Of ProfileLibraryImportFinishedMessage)(Me, Sub(msg As ProfileLibraryImportFinishedMessage)
                                                                                       SetProductVersion()
                                                                                   End Sub)

            ' Designer mode uses fixed placeholders, so no assemblies, DLL files or device data
            ' are read.
            If IsInDesignMode Then
                InitDesignTime()
            Else
                Init()
            End If
        End Sub

        ''' <summary>
        ''' Writes backing fields directly without notification; that works only because this runs
        ''' inside the constructor, before any binding reads them.
        ''' </summary>
        Private Sub InitDesignTime()
            _productName = "Accu-Gold 3"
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
            OnRefreshVersionStatus()
        End Sub

        ''' <summary>
        ''' The new checker is assigned and announced before the old one is cleaned up, so bindings
        ''' move to the new instance first. On the first call previousChecker is Nothing and the
        ''' null-conditional calls are skipped.
        ''' </summary>
        Private Sub OnRefreshVersionStatus()
            Dim previousChecker As UpdateChecker = _updateCheckViewModel
            _updateCheckViewModel = New UpdateChecker()
            RaisePropertyChanged(NameOf(UpdateCheckViewModel))
            previousChecker?.Cleanup()
            previousChecker?.Dispose()
        End Sub

        ''' <summary>
        ''' Also reached through OnClose after a successful copy or export, and it cleans up the
        ''' current update checker.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MyBase.Cleanup()
            UpdateCheckViewModel.Cleanup()
        End Sub

        Private _productName As String
        Public ReadOnly Property ProductName() As String
            Get
                Return _productName
            End Get
        End Property

        Private _applicationVersion As String
        Public ReadOnly Property ApplicationVersion() As String
            Get
                Return _applicationVersion
            End Get
        End Property

        Private _applicationVersionNumber As String
        Public ReadOnly Property ApplicationVersionNumber() As String
            Get
                Return _applicationVersionNumber
            End Get
        End Property

        Private _ftdiDriverVersion As String
        Public ReadOnly Property FtdiDriverVersion() As String
            Get
                Return _ftdiDriverVersion
            End Get
        End Property

        ''' <summary>
        ''' Only changes through OnRefreshVersionStatus, which raises PropertyChanged for it.
        ''' </summary>
        Public ReadOnly Property UpdateCheckViewModel As UpdateChecker
            Get
                Return _updateCheckViewModel
            End Get
        End Property

        Private _applicationVersionTooltip As String
        Public ReadOnly Property ApplicationVersionTooltip() As String
            Get
                Return _applicationVersionTooltip
            End Get
        End Property

        Private _applicationVersionDetails As String
        Public ReadOnly Property ApplicationVersionDetails() As String
            Get
                Return _applicationVersionDetails
            End Get
        End Property

        Private Sub SetProductName()
            _productName = My.Application.Info.ProductName
        End Sub

        Private Sub SetProductVersion()
            Dim assembly As Assembly = Assembly.GetEntryAssembly()
            If assembly Is Nothing Then
                assembly = Assembly.GetExecutingAssembly()
            End If

            Dim version As Version = assembly.GetName().Version
            Dim appVersionBuild As String = String.Format(CultureInfo.InvariantCulture, "{0}.{1}.{2}.{3}", version.Major, version.Minor, version.Build, version.Revision)
            Dim appVersion As String = FileVersionInfo.GetVersionInfo(assembly.Location).ProductVersion

            _applicationVersionNumber = appVersion
            _applicationVersion = String.Format(My.Resources.ViewModelResources.LabelApplicationVersion, appVersion)
            _applicationVersionTooltip = $"Build {appVersionBuild}"
            _applicationVersionDetails = BuildMeasurementStackVersions()
            RaisePropertyChanged(NameOf(ApplicationVersionDetails))
        End Sub

        Private Shared Function BuildMeasurementStackVersions() As String
            Dim versionAgHostDLL As FileVersionInfo = GetVersionFromDll("AgHost.dll")
            Dim agHostVersion As String = If(versionAgHostDLL Is Nothing, "-", $"v{versionAgHostDLL.FileVersion}")

            Dim versionFtdiDLL As FileVersionInfo = GetVersionFromDll("ftd2xx.dll")
            Dim ftdiVersion As String = If(versionFtdiDLL Is Nothing, "-", $"v{versionFtdiDLL.FileVersion}")

            Dim versionYukonTcpServerDLL As FileVersionInfo = GetVersionFromDll("yukon_tcp_server.dll")
            Dim yukonTcpServerVersion As String = If(versionYukonTcpServerDLL Is Nothing, "-", $"v{versionYukonTcpServerDLL.FileVersion}")

            Dim versionYukonProtocolDLL As FileVersionInfo = GetVersionFromDll("Talbelia.Yukon.YukonProtocol.dll")
            Dim yukonProtocolVersion As String = If(versionYukonProtocolDLL Is Nothing, "-", $"v{versionYukonProtocolDLL.FileVersion}")

            ' Loads from the real file system on every call, including each rebuild triggered by
            ' an import message.
            Dim libraryTree As ProfileTree = (New ProfileTreeProvider()).LoadTree(New System.IO.Abstractions.FileSystem())
            Dim profileLibraryVersion As String = If(libraryTree Is Nothing, "-", $"v{libraryTree.FileVersion}")

            Dim builder As New Text.StringBuilder()
            ' Tabs align the values in columns. The last line uses Append, so the text has no
            ' trailing newline.
            builder.AppendLine($"agHost {vbTab}{vbTab} {agHostVersion}").
                AppendLine($"FTDI (ftd2xx) {vbTab} {ftdiVersion}").
                AppendLine($"Yukon Protocol {vbTab} {yukonProtocolVersion}").
                AppendLine($"Yukon Service {vbTab} {yukonTcpServerVersion}").
                Append($"Profile Library {vbTab} {profileLibraryVersion}")

            Return builder.ToString()
        End Function

        ''' <summary>
        ''' A Nothing or empty driver version is replaced by the localized "unknown" label before it
        ''' is formatted into the display string.
        ''' </summary>
        Private Sub SetFtdiDriverVersion()
            Dim ftdiVersion As String = LastSensorAndDeviceSerial.Create().FtdiDriverVersion

            If String.IsNullOrEmpty(ftdiVersion) Then
                ftdiVersion = My.Resources.ViewModelResources.LabelFtdiUnkown
            End If

            _ftdiDriverVersion = String.Format(My.Resources.ViewModelResources.LabelFtdiDriverVersion, ftdiVersion)
        End Sub

        ''' <summary>
        ''' The toast goes through Messenger.Default rather than the injected messenger, so it
        ''' reaches only listeners registered on the default instance.
        ''' </summary>
        Private Shared Sub ShowCopyInfoToClipboardSucceeded()
            Dim myToast As ToastSuccess = New ToastSuccess(My.Resources.ViewModelResources.InfosToClipboardDialogBody, ToastClosingMode.AutoHide)
            Dim msg As ShowToastMessage = New ShowToastMessage(myToast)
            Messenger.Default.Send(msg)
        End Sub

        Private Shared Sub ShowCopyInfoToClipboardFailed()
            Dim myToast As ToastFail = New ToastFail(My.Resources.ViewModelResources.PasteFailedDialogTitle, My.Resources.ViewModelResources.PasteFailedDialogBody, ToastClosingMode.AutoHide())
            Dim msg As ShowToastMessage = New ShowToastMessage(myToast)
            Messenger.Default.Send(msg)
        End Sub

        Public ReadOnly Property WebsiteAccessor As WebsiteAccessor

        Private Shared ReadOnly Log As New Logger(GetType(AboutViewModel).Name)
        Private _isDisposed As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' _isDisposed is set even when disposing is False, so any later call does nothing. The
        ''' finalizer path releases nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If (Not _isDisposed) Then
                If disposing Then
                    _updateCheckViewModel.Dispose()
                End If
            End If
            _isDisposed = True
        End Sub

        ''' <summary>
        ''' OnClose and the success toast run only if the copy did not throw. An exception from
        ''' either of them also ends in the failure toast.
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

        ''' <summary>
        ''' The success flag keeps OnClose and the success toast outside the Try, so their
        ''' exceptions are not logged as export errors. If the dialog is cancelled, ShowDialog
        ''' returns False or Nothing, and nothing is closed or shown.
        ''' </summary>
        Private Sub OnExportLogs()
            Dim success = False
            Try
                Dim dialog = New SaveFileDialog With {
                    .Title = "Export Accu-Gold Logs",
                    .FileName = "Accu-Gold_Logs.zip"
                }

                If dialog.ShowDialog Then
                    Dim exporter As New LogExporter()
                    exporter.ExportLogs(dialog.FileName)

                    success = True
                End If
            Catch ex As Exception
                Log.Log(LogLevel.Error, ex, "Error during export of logs.")
                Dim myToast As New ToastFail(My.Resources.ViewModelResources.Toast_ExportLogsError_Title, ToastClosingMode.AutoHide())

                Messenger.Default.Send(New ShowToastMessage(myToast))
            End Try

            If success Then
                OnClose()
                Dim myToast As ToastSuccess = New ToastSuccess(My.Resources.ViewModelResources.Toast_ExportLogsSuccess_Title, ToastClosingMode.AutoHide())
                Messenger.Default.Send(New ShowToastMessage(myToast))
            End If
        End Sub

        Private Sub OnOpenRawDataFolder()
            ' Builds LocalApplicationData\Temp\Accu-Gold 3\RawDataRecordings. Whether the folder
            ' exists is not checked before it is handed to the process starter.
            Dim directory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp", "Accu-Gold 3")
            Dim subFolder = System.IO.Path.Combine(directory, "RawDataRecordings")

            _processStarter.Start(subFolder)
        End Sub

        Private Sub TryCopyInfoToClipboard()
            Dim builder As Text.StringBuilder = New Text.StringBuilder()
            AddVersionInfo(builder)

            Dim clipboard = New ClipboardWrapper()
            ' Clearing first ensures only the new text is on the clipboard. A clipboard failure
            ' propagates to OnCopyInfoToClipboard.
            clipboard.Clear()
            clipboard.SetText(builder.ToString())
        End Sub

        Private Sub OnClose()
            Cleanup()
        End Sub

        ''' <summary>
        ''' Writes a header line, then one "Name: Version" line per loaded assembly in GetAssemblies
        ''' order, so this assembly appears twice.
        ''' </summary>
        Private Shared Sub AddVersionInfo(versions As Text.StringBuilder)
            Dim executingAssembly As Assembly = Reflection.Assembly.GetExecutingAssembly()
            versions.AppendLine("Application Version: " & executingAssembly.GetName().Version.ToString())

            For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                versions.Append(a.GetName().Name).Append(": ").AppendLine(a.GetName().Version.ToString())
            Next
        End Sub

        ''' <summary>
        ''' The warning includes the exception message and stays visible until the user confirms it.
        ''' </summary>
        Private Shared Sub HandleExceptionsFromFileOpening(ex As Exception)
            Log.Error("Could not open target.", ex)
            Dim text As String = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_Menu_OpenTargetError, ex.Message)
            Dim message As ShowToastMessage = New ShowToastMessage(New ToastWarning(text, ToastClosingMode.WithUserConfirmation()))
            Messenger.Default.Send(message)
        End Sub

        ''' <summary>
        ''' The relative path is combined with this assembly's folder. Any exception, including a
        ''' missing file, is logged as a warning and yields Nothing.
        ''' </summary>
        Private Shared Function GetVersionFromDll(relativeFilePath As String) As FileVersionInfo
            Dim versionDll As FileVersionInfo = Nothing
            Try
                Dim executingAssembly As Assembly = Reflection.Assembly.GetExecutingAssembly()
                Dim fileInfo As New IO.FileInfo(executingAssembly.Location)
                Dim installDirectory As String = fileInfo.DirectoryName
                versionDll = FileVersionInfo.GetVersionInfo(My.Computer.FileSystem.CombinePath(installDirectory, relativeFilePath))

            Catch ex As Exception
                Log.Warn($"Error while loading dependency version for '{relativeFilePath}'", ex)
            End Try

            Return versionDll
        End Function
    End Class

End Namespace
