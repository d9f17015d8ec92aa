' Builds bindable menu entries from resources. The label is a TextBlock parsed from a XAML
' template held in the resources, with the localized text put in its placeholder. The icon is
' decoded from a URI. Visibility is worked out on each read from the command's CanExecute and the
' HideOnDisabled flag. IsMenuItem and IsSeparatorItem are two opposite views of one flag.
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Resources
Imports System.Reflection

Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command


Public Class MenuEntry

    Inherits GalaSoft.MvvmLight.ObservableObject

    ''' <summary>
    ''' Shared by every entry; label and template strings are looked up here by key.
    ''' </summary>
    Private Shared _resourceManager As ResourceManager = New ResourceManager("Talbelia.AccuGold.ViewModel.ViewModelResources", Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' Defaults to True, so a new entry is a menu item unless it is marked as a separator.
    ''' </summary>
    Private _isMenuItem As Boolean = True

    Public Sub New()

    End Sub

    ''' <summary>
    ''' An empty or Nothing resource ID leaves Label or IconImage as Nothing.
    ''' </summary>
    Public Sub New(ByVal labelResourceID As String, ByVal iconResourceID As String, ByVal command As RelayCommand, Optional ByVal hideOnDisabled As Boolean = False)

        If Not String.IsNullOrEmpty(labelResourceID) Then
            Me.Label = MenuEntry.CreateTextBlockFromResource(labelResourceID)
        End If

        If Not String.IsNullOrEmpty(iconResourceID) Then
            Me.IconImage = MenuEntry.LoadImageFromResource(iconResourceID)
        End If

        Me._command = command

        Me.HideOnDisabled = hideOnDisabled

    End Sub

    Public Shared Function CreateTextBlockFromResource(ByVal labelResourceID As String) As TextBlock

        ' Replaces every "$INSERT" in the "MenuItemTextBlockTemplate" string with the label text,
        ' parses the result as XAML and returns it as a TextBlock.
        Return XamlReader.Parse(_resourceManager.GetString("MenuItemTextBlockTemplate").Replace("$INSERT", _resourceManager.GetString(labelResourceID)))

    End Function

    Public Shared Function LoadImageFromResource(ByVal iconUri As String) As ImageSource

        Return BitmapFrame.Create(New Uri(iconUri, UriKind.RelativeOrAbsolute))

    End Function

    Public Property Label As TextBlock

    Public Property Description As TextBlock

    Public Property IconImage As ImageSource

    Public Property HideOnDisabled As Boolean


    Public ReadOnly Property IsVisible As Visibility
        Get
            ' Collapsed only when a command is set, it cannot execute with a Nothing parameter,
            ' and HideOnDisabled is True. The non-short-circuit And still calls CanExecute when
            ' HideOnDisabled is False.
            If (Not Me.Command Is Nothing) AndAlso ((Not Me.Command.CanExecute(Nothing)) And Me.HideOnDisabled) Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property


    Private WithEvents _command As RelayCommand

    Public Property Command() As RelayCommand
        Get
            Return _command
        End Get
        Set(ByVal value As RelayCommand)
            _command = value
        End Set
    End Property


    ''' <summary>
    ''' Setting this to True sets IsMenuItem to False, and the other way round.
    ''' </summary>
    Public Property IsSeparatorItem() As Boolean
        Get
            Return Not _isMenuItem
        End Get
        Set(ByVal value As Boolean)
            _isMenuItem = Not value
        End Set
    End Property

    Public Property IsMenuItem() As Boolean
        Get
            Return _isMenuItem
        End Get
        Set(ByVal value As Boolean)
            _isMenuItem = value
        End Set
    End Property

End Class
