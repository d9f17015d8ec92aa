Imports System.Windows.Markup

Namespace Markup
    ''' <summary>
    ''' XAML: {ext:LTranslation Properties.Resources.Key} gives the text of Key from the resources
    ''' LocalizationSettings was initialized with, in the current UI culture. A key that is missing
    ''' shows as the key itself; no key gives an empty text.
    ''' </summary>
    <MarkupExtensionReturnType(GetType(String))>
    Public Class LTranslation
        Inherits MarkupExtension

        Public Sub New()
        End Sub

        Public Sub New(key As String)
            Me.Key = key
        End Sub

        <ConstructorArgument("key")>
        Public Property Key As String

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            If String.IsNullOrEmpty(Key) Then Return String.Empty
            Dim name = Key.Substring(Key.LastIndexOf("."c) + 1)
            Dim text = LocalizationSettings.ResourceManager?.GetString(name)
            Return If(text, name)
        End Function
    End Class
End Namespace
