' Builds the data and commands behind an application information dialog. At construction it sets
' the version and driver strings, and on request it places a plain-text report on the clipboard
' listing loaded assemblies, connected sensor readings and installed licenses. The constructor
' creates the UpdateCheck instance before the commands, because three of the commands are bound to
' its methods. Closing sends CloseDialogMessage through the default messenger and then runs
' Cleanup, which also cleans up the UpdateCheck instance; Dispose disposes that instance. In
' design mode, fixed sample strings replace the version lookups.
Imports System.Windows

Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging

Imports Obdedex.BuildingBlocks.Licensing
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.MeasurementFramework

Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices

Namespace Dialogs

Public Class ApplicationInfoDialogViewModel
    Inherits ViewModelBase
    Implements IDisposable

#Region " Members "

    Private _applicationVersion As String
    Private _applicationVersionTooltip As String
    Private _ftdiDriverVersion As String

    Private _closeCommand As RelayCommand
    Private _copyInfosToClipboardCommand As RelayCommand
    Private _openTalbeliaWebsiteCommand As RelayCommand
    Private _openSoftwareUpdateLinkCommand As RelayCommand
    Private _openSoftwareUpgradeLinkCommand As RelayCommand

    Private _updateCheckViewModel As UpdateCheck

#End Region

#Region " Properties "

    Public ReadOnly Property ApplicationVersion() As String
        Get
            Return _applicationVersion
        End Get
    End Property

    Public ReadOnly Property ApplicationVersionTooltip() As String
        Get
            Return _applicationVersionTooltip
        End Get
    End Property

    Public ReadOnly Property FtdiDriverVersion() As String
        Get
            Return _ftdiDriverVersion
        End Get
    End Property

    Public ReadOnly Property CloseCommand As RelayCommand
        Get
            Return _closeCommand
        End Get
    End Property
    Public ReadOnly Property CopyInfosToClipboardCommand As RelayCommand
        Get
            Return _copyInfosToClipboardCommand
        End Get
    End Property
    Public ReadOnly Property OpenTalbeliaWebsiteCommand As RelayCommand
        Get
            Return _openTalbeliaWebsiteCommand
        End Get
    End Property
    Public ReadOnly Property OpenSoftwareUpdateLinkCommand As RelayCommand
        Get
            Return _openSoftwareUpdateLinkCommand
        End Get
    End Property
    Public ReadOnly Property OpenSoftwareUpgradeLinkCommand As RelayCommand
        Get
            Return _openSoftwareUpgradeLinkCommand
        End Get
    End Property

    Public ReadOnly Property UpdateCheckViewModel As UpdateCheck
        Get
            Return _updateCheckViewModel
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        ' This must run before InitCommands, because AddressOf UpdateCheckViewModel.X reads the
        ' property at the moment each delegate is created, and a Nothing instance there would make
        ' the command setup fail.
        InitUpdateCheckViewModel()
        InitCommands()
        ' In design mode, only the two labels get sample text, so the tooltip stays Nothing.
        If Me.IsInDesignMode Then
            InitDesignTime()
        Else
            Init()
        End If
    End Sub

    Private Sub InitCommands()
        _closeCommand = New RelayCommand(AddressOf OnClose)
        _copyInfosToClipboardCommand = New RelayCommand(AddressOf OnCopyInfosToClipboard)
        ' The delegates capture the UpdateCheck instance that exists now, so assigning a new one
        ' to _updateCheckViewModel later would not retarget these three commands.
        _openTalbeliaWebsiteCommand = New RelayCommand(AddressOf UpdateCheckViewModel.OnOpenTalbeliaWebsite)
        _openSoftwareUpdateLinkCommand = New RelayCommand(AddressOf UpdateCheckViewModel.OnOpenSoftwareUpdateLink)
        _openSoftwareUpgradeLinkCommand = New RelayCommand(AddressOf UpdateCheckViewModel.OnOpenSoftwareUpgradeLink)

    End Sub

    Private Sub InitDesignTime()
        _applicationVersion = "Version 9.99.99"
        _ftdiDriverVersion = "Driver Version 9.99.99"
    End Sub

    Private Sub Init()
        SetProductVersion()
        SetFtdiDriverVersion()
    End Sub

    Private Sub InitUpdateCheckViewModel()
        _updateCheckViewModel = New UpdateCheck()
    End Sub

#End Region

#Region " Overrides "

    Public Overrides Sub Cleanup()
        MyBase.Cleanup()
        ' The base cleanup runs first, then the nested UpdateCheck instance is cleaned up as part
        ' of this one.
        UpdateCheckViewModel.Cleanup()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Gets the product version like "X.Y Classic Zzzz"
    ''' </summary>
    ''' <remarks>
    ''' The ProductVersion delivers the "X.Y Classic Zzzz". "Classic" and/or "AccuGold" is filtered out and only "X.Y Zzzz" remains.
    ''' </remarks>
    Private Sub SetProductVersion()

        ' GetEntryAssembly returns Nothing when no managed entry point exists (for example, under
        ' some designers or test hosts), so the code falls back to the assembly containing this
        ' class.
        Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
        If thisAssembly Is Nothing Then
            thisAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        End If
        Dim buildVersion As Version = thisAssembly.GetName().Version
        Dim buildVersionString As String = String.Format("{0}.{1}.{2}.{3}", buildVersion.Major, buildVersion.Minor, buildVersion.Build, buildVersion.Revision)

        ' Replace removes every occurrence of each word, and Trim strips only leading and trailing
        ' spaces; for example, a product version of "2.5 AccuGold" ends up as "2.5".
        Dim versionString As String = FileVersionInfo.GetVersionInfo(thisAssembly.Location).ProductVersion
        ' Eliminate "Classic" and "AccuGold"
        versionString = versionString.Replace("Classic", "")
        versionString = versionString.Replace("AccuGold", "")
        versionString = versionString.Trim()

        ' The resource string is a format pattern, and the cleaned version is inserted at its {0}
        ' placeholder.
        Dim applicationVersion As String = String.Format(ViewModelResources.LabelApplicationVersion, versionString)
        _applicationVersion = applicationVersion

        _applicationVersionTooltip = "Build " & buildVersionString

    End Sub

    ''' <summary>
    ''' Gets the FTDI driver version like "A.B.C.D"
    ''' </summary>
    Private Sub SetFtdiDriverVersion()

        Dim filler As LastSensorAndDeviceSerial = LastSensorAndDeviceSerial.Create()
        Dim driverVersion As String = filler.FtdiDriverVersion
        ' Both Nothing and an empty string from the device layer fall back to the localized
        ' "unknown" label, so the format below always receives text.
        If String.IsNullOrEmpty(driverVersion) Then
            driverVersion = ViewModelResources.LabelFtdiUnkown
        End If

        Dim applicationVersion As String = String.Format(ViewModelResources.LabelFtdiDriverVersion, driverVersion)
        _ftdiDriverVersion = applicationVersion

    End Sub


    ''' <summary>
    ''' TryCopyInfosToClipboard also calls this after a successful copy, so copying closes the
    ''' dialog and runs Cleanup before the success toast is sent.
    ''' </summary>
    Private Sub OnClose()
        Messenger.Default.Send(New CloseDialogMessage())
        Cleanup()
    End Sub

    Private Sub OnCopyInfosToClipboard()
        ' Any exception here, whether from building the report, a DirectCast in the sensor
        ' section, or Clipboard.SetText when another process holds the clipboard, ends in the
        ' message box; if it happens before SetText, the dialog stays open.
        Try
            TryCopyInfosToClipboard()
        Catch ex As Exception
            MsgBox("Sorry. Pasting version information to the clipboard failed!")
        End Try
    End Sub

    Private Sub TryCopyInfosToClipboard()

        ' The report order is fixed: the version and assembly lines first, then sensor lines, then
        ' one line per license.
        Dim versions As New System.Text.StringBuilder()
        AddVersionInfos(versions)
        AddConnectedSensorInfos(versions)
        AddInstalledLicenses(versions)

        ' SetText replaces the whole clipboard content with the report.
        Clipboard.SetText(versions.ToString())

        OnClose()
        ShowCopyInfosToClipboardSucceeded()

    End Sub

    ''' <summary>
    ''' The toast hides itself automatically and is sent through the default messenger, so whichever
    ''' recipient is registered for ShowToastMessage displays it.
    ''' </summary>
    Private Shared Sub ShowCopyInfosToClipboardSucceeded()
        Dim successToast As ToastSuccess = New ToastSuccess(ViewModelResources.InfosToClipboardDialogBody, ToastClosingMode.AutoHide())
        Dim msg As New ShowToastMessage() With {.Toast = successToast}
        Messenger.Default.Send(msg)

    End Sub

    Private Shared Sub AddVersionInfos(ByVal versions As System.Text.StringBuilder)

        ' Unlike SetProductVersion, this uses the executing assembly, so the first line shows this
        ' library's version, which can differ from the dialog label.
        Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        versions.AppendLine("Application Version: " & thisAssembly.GetName().Version.ToString())
        Dim LoadedAssemblies As System.Reflection.Assembly() = System.AppDomain.CurrentDomain.GetAssemblies()
        ' Each assembly loaded in the current AppDomain adds one "Name: Version" line, in the
        ' order GetAssemblies returns them.
        For Each asm As System.Reflection.Assembly In LoadedAssemblies
            versions.Append(asm.GetName().Name)
            versions.Append(": ")
            versions.AppendLine(asm.GetName().Version.ToString())
        Next

    End Sub

    ''' <summary>
    ''' Each missing link (no device view model, no device, or no monitoring items) returns without
    ''' adding anything, so the report then simply has no sensor lines.
    ''' </summary>
    Private Shared Sub AddConnectedSensorInfos(ByVal versions As System.Text.StringBuilder)
        Dim model As DeviceViewModel = ViewModelLocator.DeviceViewModel
        If model Is Nothing Then
            Return
        End If

        ' DirectCast throws if Device is some other type, and OnCopyInfosToClipboard catches that
        ' exception.
        Dim device As AccuGoldDeviceBase = DirectCast(model.Device, AccuGoldDeviceBase)
        If device Is Nothing Then
            Return
        End If

        Dim sensorsAndDevices As Measurement.SingleMeasurement = device.MonitoringItems
        If sensorsAndDevices Is Nothing Then
            Return
        End If

        Dim dialogItems As IEnumerable(Of SensorInfoDialogItem) = MeasurementToSensorInfoDialogItems.Convert(sensorsAndDevices)
        For Each item As SensorInfoDialogItem In dialogItems
            ' Each item becomes one line such as "ItemName - SensorName: ItemValue".
            versions.AppendLine(String.Format("{0} - {1}: {2}", item.ItemName, item.SensorName, item.ItemValue))
        Next

    End Sub

    Private Shared Sub AddInstalledLicenses(ByVal versions As System.Text.StringBuilder)
        Dim licenses As LicenseStore = ViewModelLocator.LicenseStore
        Dim invalidLicensesCount As Integer = licenses.BadLicenses.Count
        ' Only licenses from the good list that are PayloadLicense instances are converted to
        ' calibration headers, and each resulting header gets one line.
        Dim payloads As IEnumerable(Of MultiSensorCalibrationHeader) = MultisensorLicenseConverter.Convert(licenses.GoodLicenses.OfType(Of PayloadLicense)())
        For Each license As MultiSensorCalibrationHeader In payloads
            AddSingleLicenseInfo(license, versions)
        Next
    End Sub

    Private Shared Sub AddSingleLicenseInfo(ByVal license As MultiSensorCalibrationHeader, ByVal versions As System.Text.StringBuilder)
        ' Headers that are neither KVStackCalibrationDTO nor MultiSensorCorrection keep this
        ' default label.
        Dim typeName As String = "Accu-Gold License"
        If TypeOf (license) Is KVStackCalibrationDTO Then
            typeName = "Multi-Sensor Calibration License"
        ElseIf TypeOf (license) Is MultiSensorCorrection Then
            typeName = "Multi-Sensor Correction License"
        End If

        ' Placeholders follow argument order, so {7} is typeName even though it is printed first;
        ' the appended NewLine ends each license on its own line.
        versions.AppendFormat("{7}: Label {0}, Sensor {1}, Digitizer {2}, Modality {3}, Anode/Filter {4}/{5}, Issue Date {6}" & System.Environment.NewLine, _
                              license.Name, _
                              license.SensorSerial, _
                              license.DigitizerSerial, _
                              license.Modality, _
                              license.AnodeMaterial, _
                              license.FilterMaterial, _
                              license.IssueDate, _
                              typeName)
    End Sub

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag is set even when disposing is False, so every later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me._updateCheckViewModel.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

End Namespace
