' Backs an About menu: it collects the product name, version strings, a multi-line summary of
' component versions and the FTDI driver version, and offers commands to refresh the update check,
' copy assembly versions to the clipboard, export logs, open the raw-data folder and open the
' privacy-policy PDF. The constructor builds the update checker and the commands first, then fills
' either design-time placeholders or real values through Init. The version text is rebuilt
' whenever a profile-library import finishes, because the details include the library version.
' Outcomes are reported as toasts on the default messenger, and a successful copy or export runs
' Cleanup. The view model owns the current UpdateChecker, replacing it on refresh and disposing it
' with itself.
Option Strict On
Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Namespace ViewModels.AppMenu
    Public Class AppMenuAboutViewModel
        Inherits ViewModelBase
        Implements IDisposable

        Private Shared ReadOnly Log As New Logger(GetType(AppMenuAboutViewModel).Name)

        ''' <summary>
        ''' Used both for the raw-data folder and, through the privacy-policy action, for opening
        ''' the PDF.
        ''' </summary>
        Private ReadOnly _processStarter As IStartAProcess

        ''' <summary>
        ''' Replaced by OnRefreshVersionStatus; it is never Nothing after construction, because the
        ''' constructor creates the first instance.
        ''' </summary>
        Private _updateCheckViewModel As Update.UpdateChecker
        Private _productName As String
        Private _applicationVersion As String
        Private _applicationVersionNumber As String
        Private _applicationVersionTooltip As String
        Private _applicationVersionDetails As String
        Private _ftdiDriverVersion As String
        Private _RefreshVersionUpdateStatus As RelayCommand
        Private _CopyInfoToClipboardCommand As RelayCommand
        Private _ExportLogsCommand As RelayCommand
        Private _OpenRawDataFolderCommand As RelayCommand
        Private _OpenPrivacyStatementCommand As ICommand
        Private _WebsiteAccessor As Update.WebsiteAccessor
        Private _isDisposed As Boolean

        Public ReadOnly Property RefreshVersionUpdateStatus As RelayCommand
            Get
                Return _RefreshVersionUpdateStatus
            End Get
        End Property

        Public ReadOnly Property CopyInfoToClipboardCommand As RelayCommand
            Get
                Return _CopyInfoToClipboardCommand
            End Get
        End Property

        Public ReadOnly Property ExportLogsCommand As RelayCommand
            Get
                Return _ExportLogsCommand
            End Get
        End Property

        Public ReadOnly Property OpenRawDataFolderCommand As RelayCommand
            Get
                Return _OpenRawDataFolderCommand
            End Get
        End Property

        Public ReadOnly Property OpenPrivacyStatementCommand As ICommand
            Get
                Return _OpenPrivacyStatementCommand
            End Get
        End Property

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

        Public ReadOnly Property UpdateCheckViewModel As Update.UpdateChecker
            Get
                Return _updateCheckViewModel
            End Get
        End Property

        Public ReadOnly Property ApplicationVersionTooltip As String
            Get
                Return _applicationVersionTooltip
            End Get
        End Property

        Public ReadOnly Property ApplicationVersionDetails As String
            Get
                Return _applicationVersionDetails
            End Get
        End Property

        Public ReadOnly Property WebsiteAccessor As Update.WebsiteAccessor
            Get
                Return _WebsiteAccessor
            End Get
        End Property

        ''' <summary>
        ''' Read fresh on each access, so it follows the clock rather than the moment of
        ''' construction.
        ''' </summary>
        Public Shared ReadOnly Property CurrentYear As String
            Get
                Return Now.Year.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        Public Sub New(processStarter As IStartAProcess, messenger As IMessenger)
            MyBase.New(messenger)

            _processStarter = processStarter
            _WebsiteAccessor = New Update.WebsiteAccessor()
            ' Runs before the commands are built, so UpdateCheckViewModel and Cleanup have a
            ' checker even in design mode.
            InitUpdateCheckViewModel()

            _CopyInfoToClipboardCommand = New RelayCommand(AddressOf OnCopyInfoToClipboard)
            _ExportLogsCommand = New RelayCommand(AddressOf OnExportLogs)
            _RefreshVersionUpdateStatus = New RelayCommand(AddressOf OnRefreshVersionStatus)
            _OpenRawDataFolderCommand = New RelayCommand(AddressOf OnOpenRawDataFolder)
            ' The PDF is looked up in a SetupContent subfolder next to the executing assembly, not
            ' in the working directory.
            Dim privacyPolicyFilePath As String = IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\SetupContent\Accu-Gold 3 privacy policy.pdf"
            ' The success callback does nothing; an exception while opening goes to
            ' HandleExceptionsFromFileOpening, which logs it and shows a warning toast.
            _OpenPrivacyStatementCommand = New OpenFileMenuAction(
                privacyPolicyFilePath,
                _processStarter,
                Sub()
                    Return
                End Sub,
                AddressOf HandleExceptionsFromFileOpening,
                "OpenPrivacyPolicy"
           )

            ' The handler recomputes all version strings, so the profile-library line in
            ' ApplicationVersionDetails shows the newly imported library.
            MessengerInstance.Register(Of Messages.ProfileLibraryImportFinishedMessage)(Me, Sub(msg)
                                                                                                SetProductVersion()
                                                                                            End Sub)
            ' The design-time branch returns before Init, so the designer never reads assemblies,
            ' DLLs or driver data.
            If IsInDesignMode Then
                InitDesignTime()
                Return
            End If

            Init()
        End Sub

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
        ''' The new checker is created and announced before the old one is cleaned up and disposed,
        ''' so a bound view has switched to the new instance by then. On the first call
        ''' previousChecker is Nothing and nothing is disposed.
        ''' </summary>
        Private Sub OnRefreshVersionStatus()
            Dim previousChecker As Update.UpdateChecker = _updateCheckViewModel
            _updateCheckViewModel = New Update.UpdateChecker()
            RaisePropertyChanged(NameOf(UpdateCheckViewModel))
            If previousChecker IsNot Nothing Then
                previousChecker.Cleanup()
                previousChecker.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Cleans up whichever checker is current at the time of the call; OnClose reaches this
        ''' after a successful copy or export.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MyBase.Cleanup()
            UpdateCheckViewModel.Cleanup()
        End Sub

        Private Sub SetProductName()
            _productName = My.Application.Info.ProductName
        End Sub

        Private Sub SetProductVersion()
            Dim executingAssembly As Assembly = Assembly.GetEntryAssembly()

            If executingAssembly Is Nothing Then
                executingAssembly = Assembly.GetExecutingAssembly()
            End If

            Dim assemblyVersion As Version = executingAssembly.GetName().Version
            Dim buildVersion As String = String.Format(CultureInfo.InvariantCulture, "{0}.{1}.{2}.{3}", assemblyVersion.Major, assemblyVersion.Minor, assemblyVersion.Build, assemblyVersion.Revision)
            Dim versionNumber As String = FileVersionInfo.GetVersionInfo(executingAssembly.Location).ProductVersion
            _applicationVersionNumber = versionNumber
            _applicationVersion = String.Format(My.Resources.ViewModelResources.LabelApplicationVersion, versionNumber)
            _applicationVersionTooltip = String.Format("Build {0}", buildVersion)
            _applicationVersionDetails = BuildMeasurementStackVersions()

            ' The change notification lets a refresh after a library import reach a bound view.
            RaisePropertyChanged(NameOf(ApplicationVersionDetails))
        End Sub

        Private Shared Function BuildMeasurementStackVersions() As String
            Dim agHostVersionInfo = GetVersionFromDll("AgHost.dll")
            Dim agHostVersion = If(agHostVersionInfo Is Nothing, "-", $"v{agHostVersionInfo.FileVersion}")
            Dim ftdVersionInfo = GetVersionFromDll("ftd2xx.dll")
            Dim ftdVersion = If(ftdVersionInfo Is Nothing, "-", $"v{ftdVersionInfo.FileVersion}")
            Dim yukonServiceVersionInfo = GetVersionFromDll("yukon_tcp_server.dll")
            Dim yukonServiceVersion = If(yukonServiceVersionInfo Is Nothing, "-", $"v{yukonServiceVersionInfo.FileVersion}")
            Dim yukonProtocolVersionInfo = GetVersionFromDll("Talbelia.Yukon.YukonProtocol.dll")
            Dim yukonProtocolVersion = If(yukonProtocolVersionInfo Is Nothing, "-", $"v{yukonProtocolVersionInfo.FileVersion}")
            Dim profileLibraryTree = (New ViewModels.Helpers.ProfileTreeProvider()).LoadTree(New IO.Abstractions.FileSystem())
            Dim profileLibraryVersion = If(profileLibraryTree Is Nothing, "-", $"v{profileLibraryTree.FileVersion}")

            Dim builder = New StringBuilder()
            builder.AppendLine($"agHost {vbTab}{vbTab} {agHostVersion}").
                AppendLine($"FTDI (ftd2xx) {vbTab} {ftdVersion}").
                AppendLine($"Yukon Protocol {vbTab} {yukonProtocolVersion}").
                AppendLine($"Yukon Service {vbTab} {yukonServiceVersion}").
                Append($"Profile Library {vbTab} {profileLibraryVersion}")

            Return builder.ToString()
        End Function

        Private Sub SetFtdiDriverVersion()
            Dim ftdiDriverVersion = Devices.LastSensorAndDeviceSerial.Create().FtdiDriverVersion
            ' Both a null and an empty driver version give the unknown label, so the formatted
            ' text always has a value.
            If String.IsNullOrEmpty(ftdiDriverVersion) Then
                ftdiDriverVersion = My.Resources.ViewModelResources.LabelFtdiUnkown
            End If

            _ftdiDriverVersion = String.Format(My.Resources.ViewModelResources.LabelFtdiDriverVersion, ftdiDriverVersion)
        End Sub

        ''' <summary>
        ''' A failure in the copy, in OnClose or in the success toast ends in the failure toast. The
        ''' exception is not logged.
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
            ' Stays False when the user cancels the dialog, so a cancel shows no toast and runs no
            ' Cleanup.
            Dim isExportSuccess As Boolean = False

            Try
                Dim dialog As New Microsoft.Win32.SaveFileDialog() With {
                    .Title = "Export Accu-Gold Logs",
                    .FileName = "Accu-Gold_Logs.zip"
                }
                Dim dialogResult As Boolean? = dialog.ShowDialog()

                If dialogResult.GetValueOrDefault Then
                    Dim exporter As New LogExporter()
                    exporter.ExportLogs(dialog.FileName)

                    isExportSuccess = True
                End If
            Catch ex As Exception
                Log.Log(LogLevel.Error, ex, "Error during export of logs.")
                Messenger.Default.Send(New Messages.ShowToastMessage(New Toast.ToastFail(My.Resources.ViewModelResources.Toast_ExportLogsError_Title, Toast.ToastClosingMode.AutoHide())))
            End Try

            ' The success handling sits outside the Try, so an exception here is not caught by
            ' this method.
            If isExportSuccess Then
                OnClose()
                Messenger.Default.Send(New Messages.ShowToastMessage(New Toast.ToastSuccess(My.Resources.ViewModelResources.Toast_ExportLogsSuccess_Title, Toast.ToastClosingMode.AutoHide())))
            End If
        End Sub

        Private Sub OnOpenRawDataFolder()
            ' For example, with LocalApplicationData at C:\Users\x\AppData\Local this gives
            ' ...\Local\Temp\ plus the application folder plus \RawDataRecordings. The folder's
            ' existence is not checked before it is handed to the process starter.
            Dim path As String = IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp", "Accu-Gold 3"), "RawDataRecordings")
            _processStarter.Start(path)
        End Sub

        Private Sub TryCopyInfoToClipboard()
            Dim versions As New StringBuilder
            AddVersionInfo(versions)

            Dim clipboard = New ClipboardWrapper
            ' Clears first, so earlier clipboard content does not remain beside the new text.
            clipboard.Clear()
            clipboard.SetText(versions.ToString())
        End Sub

        Private Sub OnClose()
            Cleanup()
        End Sub

        Private Shared Sub ShowCopyInfoToClipboardSucceeded()
            Dim successToast As New Toast.ToastSuccess(My.Resources.ViewModelResources.InfosToClipboardDialogBody, Toast.ToastClosingMode.AutoHide())
            Dim showToastMessage As New Messages.ShowToastMessage(successToast)

            Messenger.Default.Send(Of Messages.ShowToastMessage)(showToastMessage)
        End Sub

        Private Shared Sub ShowCopyInfoToClipboardFailed()
            Dim failToast As New Toast.ToastFail(My.Resources.ViewModelResources.PasteFailedDialogTitle, My.Resources.ViewModelResources.PasteFailedDialogBody, Toast.ToastClosingMode.AutoHide())
            Dim showToastMessage As New Messages.ShowToastMessage(failToast)

            Messenger.Default.Send(Of Messages.ShowToastMessage)(showToastMessage)
        End Sub

        ''' <summary>
        ''' Writes the executing assembly's version first, then one "Name: Version" line for each
        ''' assembly loaded in the current AppDomain.
        ''' </summary>
        Private Shared Sub AddVersionInfo(versions As StringBuilder)
            Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
            versions.AppendLine("Application Version: " & executingAssembly.GetName().Version.ToString())

            Dim allAssemblies As Assembly() = AppDomain.CurrentDomain.GetAssemblies()
            For Each loadedAssembly As Assembly In allAssemblies
                versions.Append(loadedAssembly.GetName().Name).Append(": ").AppendLine(loadedAssembly.GetName().Version.ToString())
            Next
        End Sub

        ''' <summary>
        ''' The warning toast needs user confirmation, unlike the auto-hiding toasts for copy and
        ''' export.
        ''' </summary>
        Private Shared Sub HandleExceptionsFromFileOpening(ex As Exception)
            Log.Error("Could not open target.", ex)

            Dim warningMessage = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_Menu_OpenTargetError, ex.Message)
            Dim warningToast As New Toast.ToastWarning(warningMessage, Toast.ToastClosingMode.WithUserConfirmation())
            Dim message = New Messages.ShowToastMessage(warningToast)
            Messenger.Default.Send(Of Messages.ShowToastMessage)(message)
        End Sub

        ''' <summary>
        ''' The file name is resolved against the directory of the executing assembly, not the
        ''' working directory. Any failure, such as a missing file, is logged as a warning and gives
        ''' Nothing, which callers show as "-".
        ''' </summary>
        Private Shared Function GetVersionFromDll(relativeFilePath As String) As FileVersionInfo
            Dim versionInfo As FileVersionInfo = Nothing

            Try
                Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
                Dim assemblyFile As New System.IO.FileInfo(executingAssembly.Location)
                Dim pathOfAgHost As String = assemblyFile.DirectoryName
                Dim pathOfAgHostInWorkingDir As String = My.Computer.FileSystem.CombinePath(pathOfAgHost, relativeFilePath)
                versionInfo = FileVersionInfo.GetVersionInfo(pathOfAgHostInWorkingDir)
            Catch ex As Exception
                Log.Warn($"Error while loading dependency version for '{relativeFilePath}'", ex)
            End Try

            Return versionInfo
        End Function

#Region "IDisposable Support"

        ''' <summary>
        ''' Only the first call with disposing True disposes the current checker. The flag is set on
        ''' every path, so later calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    _updateCheckViewModel.Dispose()
                End If
            End If

            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
