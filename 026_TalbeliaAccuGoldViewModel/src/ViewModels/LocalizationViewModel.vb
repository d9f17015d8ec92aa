' Switches the display language when a ChangeDisplayLanguageMessage arrives. The handler turns the
' message content into a CultureInfo and stores its name in settings. It then sets the culture on
' ItemTypes and on the localization settings, broadcasts DisplayLanguageChangedMessage, and last
' shows a toast that stays until the user confirms it. The shorter constructor uses
' Messenger.Default.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.Globalization
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels
Public Class LocalizationViewModel
	Inherits ViewModelBase

	Private ReadOnly _localization As ILocalizationSettings
	Private ReadOnly _settings As SettingsWrapper

	Public Sub New(localization As ILocalizationSettings, settings As SettingsWrapper)
		Me.New(localization, settings, Messenger.Default)
	End Sub

	Public Sub New(localization As ILocalizationSettings, settings As SettingsWrapper, messenger As IMessenger)
		MyBase.New(messenger)
		_localization = localization
		_settings = settings

		MessengerInstance.Register(Of ChangeDisplayLanguageMessage)(Me, AddressOf OnChangeViewLanguageMessage)
	End Sub

	Private Sub OnChangeViewLanguageMessage(msg As ChangeDisplayLanguageMessage)
		' An unknown culture name makes the CultureInfo constructor throw, so nothing below runs
		' and the settings keep the old code.
		Dim newCulture = New System.Globalization.CultureInfo(msg.Content)

		_log.Log(LogLevel.Info, "Changing Language to " & newCulture.Name & " (" & newCulture.DisplayName & ")")

		' The canonical Name is stored, so a content of "de-de" is saved as "de-DE".
		_settings.SelectedLanguageCode = newCulture.Name

		' ItemTypes is switched before the broadcast, so it already holds the new culture when
		' DisplayLanguageChangedMessage goes out.
		PrepareForCultureSwitch(newCulture)
		NotifyAllComponentsOfNewCulture(newCulture)

		ShowUserToastInfo(newCulture)
	End Sub

	Private Sub ShowUserToastInfo(culture As System.Globalization.CultureInfo)
		' The title shows the language in its own script through NativeName.
		Dim toastInfo = New ToastInfo(String.Format(My.Resources.ViewModelResources.Toast_LanguageChange_Title, culture.NativeName),
			My.Resources.ViewModelResources.Toast_LanguageChange_Message,
			ToastClosingMode.WithUserConfirmation())
		Dim showLanguageToastMessage = New ShowToastMessage(toastInfo)
		MessengerInstance.Send(showLanguageToastMessage)
	End Sub

	Private Shared Sub PrepareForCultureSwitch(culture As System.Globalization.CultureInfo)
		ItemTypes.SetCulture(culture)
	End Sub

	Private Sub NotifyAllComponentsOfNewCulture(culture As System.Globalization.CultureInfo)
		_localization.SetUICulture(culture.Name)

		MessengerInstance.Send(Of DisplayLanguageChangedMessage)(New DisplayLanguageChangedMessage())
	End Sub

#Region "Fields"
	Private Shared ReadOnly _log As Logger = New Logger("LocalizationViewModel")
#End Region
End Class
End Namespace
