' Displays a view of the type set in ContentType, creating one instance per type and reusing it
' from a cache shared by every MainViewCache. Setting ContentType swaps the content at once;
' Unloaded detaches the view and Loaded reattaches the cached one.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class MainViewCache
    Inherits UserControl

    ''' <summary>
    ''' Keyed by view type and shared, so a view created by one host is reused by all of them.
    ''' </summary>
    Private Shared ReadOnly _viewCache As Dictionary(Of Type, Object) = New Dictionary(Of Type, Object)
    Private _contentType As Type

    Public Property ContentType() As Type
        Get
            Return _contentType
        End Get
        Set(value As Type)
            _contentType = value
            InitContent(value)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitContent(value As Type)
        If _viewCache.ContainsKey(value) Then
            Content = _viewCache(value)
        Else
            Dim instance As Control = TryCast(Activator.CreateInstance(value), Control)
            instance.RenderSize = RenderSize
            _viewCache.Add(value, instance)
            Content = instance
        End If
    End Sub

    Private Sub MainViewCache_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Detaching lets the cached view be shown by another host; Loaded puts it back.
        Content = Nothing
    End Sub

    Private Sub MainViewCache_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If _contentType IsNot Nothing AndAlso Content Is Nothing Then
            InitContent(_contentType)
        End If
    End Sub
End Class
