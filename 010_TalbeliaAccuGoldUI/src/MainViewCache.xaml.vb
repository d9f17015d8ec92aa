' Keeps one view per type in a dictionary shared by every MainViewCache, so returning to a
' ContentType reuses the same control. Setting ContentType fetches or creates the view
' immediately, and Loaded restores it after Unloaded cleared Content.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' This control is used internally to shadow the 'Content' property of the MainFrame
''' </summary>
Partial Public Class MainViewCache
	Shared ReadOnly _viewCache As New Dictionary(Of Type, Object)

	Public Property ContentType As Type
		Get
			Return _contentType
		End Get
		Set(value As Type)
			_contentType = value
			InitContent(value)
		End Set
	End Property

	Private _contentType As Type

	Public Sub New()
		InitializeComponent()
	End Sub

	Private Sub InitContent(value As Type)
        If _viewCache.ContainsKey(value) Then
            Content = _viewCache(value)
        Else
            Dim view As Control = TryCast(Activator.CreateInstance(value), Control)
            view.RenderSize = RenderSize
            _viewCache.Add(value, view)
            Content = view
        End If
    End Sub

	Private Sub MainViewCache_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		If _contentType IsNot Nothing AndAlso Content Is Nothing Then
			InitContent(_contentType)
		End If
	End Sub

	Private Sub MainViewCache_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Releasing the view detaches it from this control, so Loaded or another MainViewCache can
        ' show the cached instance again later.
        Content = Nothing
    End Sub
End Class
