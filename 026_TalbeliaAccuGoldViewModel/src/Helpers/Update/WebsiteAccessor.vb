' A view model that opens support and company links in response to RelayCommand bindings. Each
' command handler first calls Cleanup from ViewModelBase, then passes a link from the resources to
' IStartAProcess. If starting the process throws, the error is logged and a warning toast is sent
' through the default messenger; the toast needs the user to confirm it. The public constructor
' uses ProcessStarter, while the Friend one takes an injected starter. OpenSoftwareUpdateLink is
' Friend and skips Cleanup; AutoUpdateChecker calls it when the user accepts an update.
Imports System.Globalization
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace Helpers.Update

  Public Class WebsiteAccessor
    Inherits GalaSoft.MvvmLight.ViewModelBase
    Private Shared ReadOnly _log As Logger = New Logger(GetType(WebsiteAccessor).FullName)
    Private ReadOnly _processStarter As IStartAProcess

    ''' <summary>
    ''' Rejects Nothing at once, so OpenUrl never has to check the starter.
    ''' </summary>
    Friend Sub New(processStarter As IStartAProcess)
      If processStarter Is Nothing Then
        Throw New ArgumentNullException("processStarter")
      End If
      _processStarter = processStarter
      ' Each command is created once here, so its property always returns the same instance.
      _OpenTalbeliaWebsiteCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnOpenTalbeliaWebsite)
      _OpenAccuGoldSupportWebsiteCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnOpenAccuGoldSupportWebsite)
      _OpenObdedexWebsiteCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnOpenObdedexWebsite)
      _OpenSoftwareUpdateLinkCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnOpenSoftwareUpdateLink)
      _EmailTalbeliaSupportCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnEmailTalbeliaSupport)
      _ShareSessionWithTalbeliaSupportCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnShareSessionWithTalbeliaSupport)
      _CallTalbeliaSupportCommand = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnCallTalbeliaSupport)
      _OpenTalbeliaFileSharingPage = New GalaSoft.MvvmLight.CommandWpf.RelayCommand(AddressOf OnOpenTalbeliaFileSharingPage)
    End Sub

    Public Sub New()
      Me.New(New ProcessStarter())
    End Sub

#Region "Commands"

    ''' <summary>
    ''' This field and its property lack the Command suffix used by the others; bindings must use
    ''' the name as it stands.
    ''' </summary>
    Private _OpenTalbeliaFileSharingPage As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property OpenTalbeliaFileSharingPage As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._OpenTalbeliaFileSharingPage
      End Get
    End Property

    Private _OpenTalbeliaWebsiteCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property OpenTalbeliaWebsiteCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._OpenTalbeliaWebsiteCommand
      End Get
    End Property

    Private _OpenAccuGoldSupportWebsiteCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property OpenAccuGoldSupportWebsiteCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._OpenAccuGoldSupportWebsiteCommand
      End Get
    End Property

    Private _OpenObdedexWebsiteCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property OpenObdedexWebsiteCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._OpenObdedexWebsiteCommand
      End Get
    End Property

    Private _OpenSoftwareUpdateLinkCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property OpenSoftwareUpdateLinkCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._OpenSoftwareUpdateLinkCommand
      End Get
    End Property

    Private _EmailTalbeliaSupportCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property EmailTalbeliaSupportCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._EmailTalbeliaSupportCommand
      End Get
    End Property

    Private _ShareSessionWithTalbeliaSupportCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property ShareSessionWithTalbeliaSupportCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._ShareSessionWithTalbeliaSupportCommand
      End Get
    End Property

    Private _CallTalbeliaSupportCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand

    Public ReadOnly Property CallTalbeliaSupportCommand As GalaSoft.MvvmLight.CommandWpf.RelayCommand
      Get
        Return Me._CallTalbeliaSupportCommand
      End Get
    End Property
#End Region

    Private Sub OnOpenTalbeliaFileSharingPage()
      ' Cleanup runs before the link opens; commands stay callable afterwards.
      OnClose()
      OpenUrl(ViewModelResources.TalbeliaFileSharingUrl)
    End Sub

    Private Sub OnEmailTalbeliaSupport()
      OnClose()
      ' The resource string goes to the process starter unchanged, whatever kind of link it holds.
      OpenUrl(ViewModelResources.TalbeliaEmailSupportLink)
    End Sub

    Private Sub OnShareSessionWithTalbeliaSupport()
      OnClose()
      OpenUrl(ViewModelResources.ShareSessionWithTalbeliaEmailSupportLink)
    End Sub

    Private Sub OnCallTalbeliaSupport()
      OnClose()
      OpenUrl(ViewModelResources.TalbeliaPhoneSupportLink)
    End Sub

    Private Sub OnOpenTalbeliaWebsite()
      OnClose()
      OpenUrl(ViewModelResources.TalbeliaWebsiteUrl)
    End Sub

    Private Sub OnOpenAccuGoldSupportWebsite()
      OnClose()
      OpenUrl(ViewModelResources.AccuGoldSupportWebsiteUrl)
    End Sub

    Private Sub OnOpenSoftwareUpdateLink()
      OnClose()
      OpenSoftwareUpdateLink()
    End Sub

    ''' <summary>
    ''' Unlike the command handlers, no Cleanup runs here, so callers outside the view keep this
    ''' instance's messenger registrations.
    ''' </summary>
    Friend Sub OpenSoftwareUpdateLink()
      OpenUrl(ViewModelResources.TalbeliaDownloadUrl)
    End Sub

    Private Sub OnOpenObdedexWebsite()
      OnClose()
      OpenUrl(ViewModelResources.ObdedexWebsiteUrl)
    End Sub

    ''' <summary>
    ''' All handlers share this single close step, so changing it affects every command.
    ''' </summary>
    Private Sub OnClose()
      Cleanup()
    End Sub

    Private Sub OpenUrl(webLink As String)
      Try
        ' The link is passed raw; any failure starting it is handled below, not thrown to the
        ' command.
        _processStarter.Start(webLink)
      Catch ex As Exception
        _log.[Error]("Could not open URL.", ex)
        ' The format string receives the link as {0} and the exception message as {1}.
        Dim message As String = String.Format(CultureInfo.CurrentCulture, ViewModelResources.Toast_WebsiteAccessor_OpenUrlError, webLink, ex.Message)
        ' WithUserConfirmation keeps the warning up until the user confirms it.
        Dim toastMessage = New ShowToastMessage(New ToastWarning(message, ToastClosingMode.WithUserConfirmation))
        Messenger.Default.Send(toastMessage)
      End Try
    End Sub
  End Class

End Namespace
