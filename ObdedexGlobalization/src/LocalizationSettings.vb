Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Threading

''' <summary>
''' The application's localization: the resources of the user interface and the culture they are
''' shown in. Initialize sets it up once at start; Current serves it afterwards.
''' </summary>
Public Class LocalizationSettings
    Implements ILocalizationSettings

    Private Shared _current As New LocalizationSettings(Nothing, Nothing)

    Private ReadOnly _resourceAssembly As Assembly
    Private ReadOnly _resourceManager As ResourceManager
    Private _currentCulture As CultureInfo = CultureInfo.CurrentUICulture

    Private Sub New(resourceAssembly As Assembly, resourceManager As ResourceManager)
        _resourceAssembly = resourceAssembly
        _resourceManager = resourceManager
    End Sub

    Public Shared ReadOnly Property Current As ILocalizationSettings
        Get
            Return _current
        End Get
    End Property

    ''' <summary>
    ''' The resources the markup extension LTranslation reads.
    ''' </summary>
    Friend Shared ReadOnly Property ResourceManager As ResourceManager
        Get
            Return _current._resourceManager
        End Get
    End Property

    Public Shared Sub Initialize(resourceAssembly As Assembly, resourceManager As ResourceManager)
        _current = New LocalizationSettings(resourceAssembly, resourceManager)
    End Sub

    Public ReadOnly Property CurrentCulture As CultureInfo Implements ILocalizationSettings.CurrentCulture
        Get
            Return _currentCulture
        End Get
    End Property

    ''' <summary>
    ''' Sets the UI culture of this thread and of threads started later. An empty name keeps the
    ''' culture of the system.
    ''' </summary>
    Public Sub SetUICulture(cultureName As String) Implements ILocalizationSettings.SetUICulture
        Dim culture = If(String.IsNullOrEmpty(cultureName), CultureInfo.InstalledUICulture, CultureInfo.GetCultureInfo(cultureName))
        _currentCulture = culture
        Thread.CurrentThread.CurrentUICulture = culture
        CultureInfo.DefaultThreadCurrentUICulture = culture
    End Sub

    ''' <summary>
    ''' Formats numbers and dates in the culture, on this thread and on threads started later.
    ''' </summary>
    Public Shared Sub SetApplicationWindowsCulture(culture As CultureInfo)
        Thread.CurrentThread.CurrentCulture = culture
        CultureInfo.DefaultThreadCurrentCulture = culture
    End Sub

    ''' <summary>
    ''' WPF bindings format in the Language of their element, en-US unless set: this makes the
    ''' culture the default Language of every element. Call once, before the first window.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Shared Sub SetXamlBindingLanguage(culture As CultureInfo)
        System.Windows.FrameworkElement.LanguageProperty.OverrideMetadata(
            GetType(System.Windows.FrameworkElement),
            New System.Windows.FrameworkPropertyMetadata(System.Windows.Markup.XmlLanguage.GetLanguage(culture.IetfLanguageTag)))
    End Sub
End Class
