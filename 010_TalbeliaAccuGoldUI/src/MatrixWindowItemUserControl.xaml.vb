' Switches this control between the "Big", "Normal", "Small" and "Tiny" visual states whenever its
' size changes, choosing by its actual height and width. The handler is attached in the
' constructor right after InitializeComponent, because it reads the named viewbox and dockPanel
' elements.
Imports Obdedex.LogWrapper
Imports System.Windows
Imports System.Windows.Media.Animation

Public Class MatrixWindowItemUserControl
    Private _descriptionWidth As Double

    Public Property DescriptionWidth As Double
        Get
            Return _descriptionWidth
        End Get
        Set(value As Double)
            _descriptionWidth = value
        End Set
    End Property

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        InitHandlers()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub InitHandlers()
        AddHandler Me.SizeChanged, AddressOf Me.OnSizeChanged
    End Sub

    Private Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Checks run in order, so the first match wins. For example, 400x300 gives Big, 60x150
        ' gives Tiny, 60x300 gives Small, and 200x300 gives Normal.
        If (Me.ActualHeight > 350 And Me.ActualWidth > 250) Then
            VisualStateManager.GoToState(Me, "Big", False)
            ' Keeps the viewbox 10 units narrower than the dock panel.
            Me.viewbox.MaxWidth = Me.dockPanel.ActualWidth - 10
        ElseIf (Me.ActualHeight < 80 AndAlso Me.ActualWidth < 200) Then
            VisualStateManager.GoToState(Me, "Tiny", False)
        ElseIf (Me.ActualHeight < 80) Then
            VisualStateManager.GoToState(Me, "Small", False)
        Else
            VisualStateManager.GoToState(Me, "Normal", False)
            Me.viewbox.MaxWidth = Me.dockPanel.ActualWidth - 10

        End If
    End Sub

End Class
