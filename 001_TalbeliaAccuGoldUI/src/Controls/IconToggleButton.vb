' Defines a toggle button with an extra CustomIcon element that a control template can show beside
' the Content, which receives child elements written in XAML. The default style is keyed to
' IconToggleButton, so its own theme template applies.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup

Namespace Controls
    <ContentProperty("Content")>
    Public Class IconToggleButton
        Inherits ToggleButton

        <Description("Should be a Path Object")>
        Public Property CustomIcon() As FrameworkElement
            Get
                Return GetValue(CustomIconProperty)
            End Get
            Set(value As FrameworkElement)
                SetValue(CustomIconProperty, value)
            End Set
        End Property

        Public Shared ReadOnly Property CustomIconProperty As DependencyProperty
            Get
                Return _CustomIconProperty
            End Get
        End Property

        ''' <summary>
        ''' Registered with a Nothing default and exposed through the shared read-only property
        ''' above for bindings and templates.
        ''' </summary>
        Private Shared _CustomIconProperty As DependencyProperty = DependencyProperty.Register("CustomIcon", GetType(FrameworkElement), GetType(IconToggleButton), New UIPropertyMetadata(Nothing))

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(IconToggleButton), New FrameworkPropertyMetadata(GetType(IconToggleButton)))
        End Sub

        Public Sub New()
            CustomIcon = Nothing
        End Sub
    End Class
End Namespace
