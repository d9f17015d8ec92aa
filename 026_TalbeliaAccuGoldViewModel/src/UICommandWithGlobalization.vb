' A command whose label and tooltip are looked up by resource key each time they are read, in the
' current thread's UI culture. When a key is null or empty, the stored base value is used instead.
' The base starts with empty label and tooltip. When DisplayLanguageChangedMessage arrives, it
' raises PropertyChanged for both, so bindings read them again in the new language.
Imports System.Resources
Imports System.Threading
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Public Class UICommandWithGlobalization
    Inherits UICommand

    Private ReadOnly _labelResourceKey As String
    Private ReadOnly _tooltipResourceKey As String
    Private ReadOnly _resourceManager As ResourceManager

    ''' <summary>
    ''' The setter writes the base value, but the getter never returns it while a label key is set.
    ''' </summary>
    Public Overrides Property Label As String
        Get
            If Not String.IsNullOrEmpty(_labelResourceKey) Then
                Return _resourceManager.GetString(_labelResourceKey, Thread.CurrentThread.CurrentUICulture)
            End If
            Return MyBase.Label
        End Get
        Set
            MyBase.Label = Value
        End Set
    End Property

    Public Overrides Property Tooltip As String
        Get
            If Not String.IsNullOrEmpty(_tooltipResourceKey) Then
                ' ResourceManager.GetString returns Nothing when the key is not found, so a
                ' mistyped key yields an empty tooltip rather than an error.
                Return _resourceManager.GetString(_tooltipResourceKey, Thread.CurrentThread.CurrentUICulture)
            End If
            Return MyBase.Tooltip
        End Get
        Set
            MyBase.Tooltip = Value
        End Set
    End Property

    Public Sub New(command As ICommand,
            resourceManager As ResourceManager,
            labelResourceKey As String,
            tooltipResourceKey As String,
            isVisible As Boolean)
        MyBase.New(command, String.Empty, String.Empty, isVisible)
        Me._labelResourceKey = labelResourceKey
        Me._tooltipResourceKey = tooltipResourceKey
        Me._resourceManager = resourceManager

        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnViewLanguageChangedMessage)
    End Sub

    ''' <summary>
    ''' The property names are passed as strings and must match Label and Tooltip exactly, or
    ''' bindings will not refresh.
    ''' </summary>
    Private Sub OnViewLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
        RaisePropertyChanged("Tooltip")
        RaisePropertyChanged("Label")
    End Sub
End Class
