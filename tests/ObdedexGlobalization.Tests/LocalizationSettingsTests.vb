Imports System.Globalization
Imports System.Resources
Imports System.Threading
Imports Obdedex.Globalization
Imports Obdedex.Globalization.Markup
Imports Xunit

Public Class LocalizationSettingsTests

    ''' <summary>
    ''' As the application starts (Initialize, SetUICulture from the saved language) and as the
    ''' language view model switches later; the text comes through the XAML markup extension.
    ''' </summary>
    <Fact>
    Public Sub SwitchingTheUICultureChangesTheCultureResourcesResolveIn()
        ' Both are restored in Finally, so the cultures that SetUICulture switches to stay neither
        ' on the test thread nor as the default for new threads.
        Dim uiCulture = Thread.CurrentThread.CurrentUICulture
        Dim defaultUiCulture = CultureInfo.DefaultThreadCurrentUICulture
        Try
            ' The strings come from the ViewStrings resources embedded in this test assembly.
            LocalizationSettings.Initialize(GetType(LocalizationSettingsTests).Assembly, New ResourceManager("Obdedex.Globalization.Tests.ViewStrings", GetType(LocalizationSettingsTests).Assembly))
            Dim text As New LTranslation("Properties.Resources.Dialog_Cancel")

            LocalizationSettings.Current.SetUICulture("en-US")
            ' Without a service provider, ProvideValue reads the text at the current UI culture,
            ' so the same LTranslation gives English here and German after the switch.
            Assert.Equal("Cancel", text.ProvideValue(Nothing))

            LocalizationSettings.Current.SetUICulture("de-DE")
            Assert.Equal("de-DE", LocalizationSettings.Current.CurrentCulture.Name)
            Assert.Equal("Abbrechen", text.ProvideValue(Nothing))
            ' An unknown key yields its name without the Properties.Resources prefix.
            Assert.Equal("Dialog_Missing", New LTranslation("Properties.Resources.Dialog_Missing").ProvideValue(Nothing))
        Finally
            Thread.CurrentThread.CurrentUICulture = uiCulture
            CultureInfo.DefaultThreadCurrentUICulture = defaultUiCulture
        End Try
    End Sub
End Class
