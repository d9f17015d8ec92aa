' Defines a content control that carries two lists of buttons, Actions and GlobalActions, beside
' its content for a control template to place. Both lists are dependency properties, so templates
' and bindings can read them. Each instance gets its own fresh collections when it is constructed.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Namespace Controls
    <Description("Represents a custom Container Panel with Actions for the content.")>
    Public Class ActionsPanel
        Inherits ContentControl

#Region "DependencyProps"
        ''' <summary>
        ''' The metadata default here is one collection object shared by every panel; the instance
        ''' constructor replaces it so buttons added to one panel never appear in another's list.
        ''' </summary>
        Public Shared ReadOnly ActionsProperty As DependencyProperty = DependencyProperty.Register("Actions", GetType(ObservableCollection(Of ButtonBase)), GetType(ActionsPanel), New PropertyMetadata(New ObservableCollection(Of ButtonBase)()))
        Public Shared ReadOnly GlobalActionsProperty As DependencyProperty = DependencyProperty.Register("GlobalActions", GetType(ObservableCollection(Of ButtonBase)), GetType(ActionsPanel), New PropertyMetadata(New ObservableCollection(Of ButtonBase)()))

#End Region

        ''' <summary>
        ''' Points the default style lookup at ActionsPanel, so the theme style for this type
        ''' supplies the template rather than ContentControl's.
        ''' </summary>
        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(ActionsPanel), New FrameworkPropertyMetadata(GetType(ActionsPanel)))
        End Sub

        <Description("A List of Buttons.")>
        Public Property Actions() As ObservableCollection(Of ButtonBase)
            Get
                Return GetValue(ActionsProperty)
            End Get
            Set(value As ObservableCollection(Of ButtonBase))
                SetValue(ActionsProperty, value)
            End Set
        End Property

        Public Property GlobalActions() As ObservableCollection(Of ButtonBase)
            Get
                Return GetValue(GlobalActionsProperty)
            End Get
            Set(value As ObservableCollection(Of ButtonBase))
                SetValue(GlobalActionsProperty, value)
            End Set
        End Property

        Public Sub New()
            Actions = New ObservableCollection(Of ButtonBase)()
            GlobalActions = New ObservableCollection(Of ButtonBase)()
        End Sub
    End Class
End Namespace
