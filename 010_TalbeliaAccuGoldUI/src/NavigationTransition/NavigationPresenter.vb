' Animates between views whenever Content changes: the old and new values are each wrapped in a
' ContentPresenter and passed to a FluidKit TransitionPresenter, the one element the constructor
' puts in Children and thus the visual child shown. Presenters for ContentViewModelBase values are
' cached per view model and stay in TransitionPresenter.Items. Any other value gets a fresh
' presenter that replaces the last uncached one. On each switch, GoForward is read first to set
' the direction of a navigation-aware transition, and only then does the animation run. Setting
' ViewModelLocator runs the subclass's PreloadDataTemplates, which the session presenter uses to
' create its view model's presenter ahead of time.
Option Strict Off
Imports System.Windows
Imports System.Windows.Controls
Imports FluidKit.Controls
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace NavigationTransition

Public MustInherit Class NavigationPresenter
    Inherits ContentControl

    ''' <summary>
    ''' One presenter per ContentViewModelBase that has appeared as content, so showing that view
    ''' model again reuses the same presenter; nothing here ever removes an entry.
    ''' </summary>
    Private ReadOnly _contentPresenterCache As New Dictionary(Of ContentViewModelBase, ContentPresenter)
    ''' <summary>
    ''' The uncached presenter last added to Items, replaced by the next one.
    ''' </summary>
    Private _uncachedPresenter As ContentPresenter
    ''' <summary>
    ''' Holds every presenter added by AnimateContentSwitch or PreloadDataTemplates in its Items and
    ''' performs the animated switch between two of them.
    ''' </summary>
    <CLSCompliant(False)>
    Protected ReadOnly TransitionPresenter As New TransitionPresenter
    ''' <summary>
    ''' Read on each Content change: True sets a navigation-aware transition to forward, False (the
    ''' default) to backward.
    ''' </summary>
    Public Shared ReadOnly GoForwardProperty As DependencyProperty = DependencyProperty.Register("GoForward",
                                                                                                 GetType(Boolean),
                                                                                                 GetType(
                                                                                                     NavigationPresenter),
                                                                                                 New _
                                                                                                     FrameworkPropertyMetadata(
                                                                                                         False))

    ''' <summary>
    ''' The change callback runs only when a value is assigned, not for this default, and WPF shares
    ''' one default instance among all NavigationPresenters.
    ''' </summary>
    Public Shared ReadOnly TransitionProperty As DependencyProperty = DependencyProperty.Register("Transition",
                                                                                                  GetType(Transition),
                                                                                                  GetType(
                                                                                                      NavigationPresenter),
                                                                                                  New _
                                                                                                      FrameworkPropertyMetadata(
                                                                                                          New _
                                                                                                              NavigationSlideTransition(),
                                                                                                          AddressOf _
                                                                                                            OnTransitionChanged))

    ''' <summary>
    ''' Stored only; no callback is attached and nothing in this class reads it.
    ''' </summary>
    Public Shared ReadOnly DataTemplateListProperty As DependencyProperty =
                               DependencyProperty.Register("DataTemplateList",
                                                           GetType(List(Of DataTemplate)),
                                                           GetType(NavigationPresenter),
                                                           New FrameworkPropertyMetadata())

    ''' <summary>
    ''' Assigning a locator calls OnDataTemplateListChanged, which runs the subclass's
    ''' PreloadDataTemplates with the new locator.
    ''' </summary>
    Public Shared ReadOnly ViewModelLocatorProperty As DependencyProperty =
       DependencyProperty.Register("ViewModelLocator",
                                   GetType(ViewModelLocator),
                                   GetType(NavigationPresenter),
                                   New FrameworkPropertyMetadata(AddressOf OnDataTemplateListChanged))

    ''' <summary>
    ''' Children gets this control as visual parent and no logical parent, and TransitionPresenter
    ''' becomes its only entry.
    ''' </summary>
    Protected Sub New()
        Children = New UIElementCollection(Me, Nothing)
        Children.Add(TransitionPresenter)
    End Sub

    ''' <summary>
    ''' Sends every Content change on any NavigationPresenter to OnContentValueChanged, which starts
    ''' the animated switch.
    ''' </summary>
    Shared Sub New()
        ContentProperty.OverrideMetadata(
            GetType(NavigationPresenter),
            New FrameworkPropertyMetadata(Nothing,
                                          AddressOf OnContentValueChanged))
    End Sub


    Public Property GoForward() As Boolean
        Get
            Return GetValue(GoForwardProperty)
        End Get
        Set(Value As Boolean)
            SetValue(GoForwardProperty, Value)
        End Set
    End Property

    <CLSCompliant(False)>
    Public Property Transition() As Transition
        Get
            Return DirectCast(GetValue(TransitionProperty), Transition)
        End Get
        Set(Value As Transition)
            SetValue(TransitionProperty, Value)
        End Set
    End Property

    Public Property DataTemplateList() As List(Of DataTemplate)
        Get
            Return GetValue(DataTemplateListProperty)
        End Get
        Set(value As List(Of DataTemplate))
            SetValue(DataTemplateListProperty, value)
        End Set
    End Property

    Public Property ViewModelLocator() As ViewModelLocator
        Get
            Return DirectCast(GetValue(ViewModelLocatorProperty), ViewModelLocator)
        End Get
        Set(value As ViewModelLocator)
            SetValue(ViewModelLocatorProperty, value)
        End Set
    End Property

    Private Shared Sub OnTransitionChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim navigationPresenter = TryCast(d, NavigationPresenter)
        If navigationPresenter IsNot Nothing Then
            navigationPresenter.OnTransitionChanged(e)
        End If
    End Sub

    ''' <summary>
    ''' Copies the new transition to TransitionPresenter, which does the actual animation.
    ''' </summary>
    Private Sub OnTransitionChanged(e As DependencyPropertyChangedEventArgs)
        TransitionPresenter.Transition = DirectCast(e.NewValue, Transition)
    End Sub

    Private Shared Sub OnContentValueChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim presenter = TryCast(d, NavigationPresenter)
        If presenter IsNot Nothing Then
            presenter.OnContentValueChanged(e)
        End If
    End Sub

    Private Sub OnContentValueChanged(e As DependencyPropertyChangedEventArgs)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Must run before the switch so the transition already has the right direction when
        ' ApplyTransition starts.
        DetectTransitionDirection()
        AnimateContentSwitch(e.OldValue, e.NewValue)
        sw.[Stop]()
    End Sub

    ''' <summary>
    ''' Example: content goes from view model A to view model B; both presenters come from the
    ''' cache, B's is added to Items if absent, then the transition animates A's presenter out and
    ''' B's in.
    ''' </summary>
    Private Sub AnimateContentSwitch(oldValue As Object, newValue As Object)
        Dim oldPresenter As ContentPresenter = GetOrCreateContentPresenter(oldValue)
        Dim newPresenter As ContentPresenter = GetOrCreateContentPresenter(newValue)

        ' On the first switch the old value is Nothing, so its presenter is brand new and this
        ' size is zero.
        newPresenter.RenderSize = oldPresenter.RenderSize

        ' An uncached presenter is dropped from Items before the next one is added, so this path
        ' leaves at most one of them in Items.
        If Not TypeOf newValue Is ContentViewModelBase Then
            If _uncachedPresenter IsNot Nothing Then
                TransitionPresenter.Items.Remove(_uncachedPresenter)
            End If
            _uncachedPresenter = newPresenter
        End If

        ' Cached presenters are added once and stay in Items for later switches.
        If Not TransitionPresenter.Items.Contains(newPresenter) Then
            TransitionPresenter.Items.Add(newPresenter)
        End If

        ' Setting the first content or clearing it only adds a presenter; no animation runs.
        If oldValue IsNot Nothing AndAlso newValue IsNot Nothing Then
            TransitionPresenter.ApplyTransition(oldPresenter, newPresenter)
        End If
    End Sub

    ''' <summary>
    ''' Returns the cached presenter for a ContentViewModelBase, creating and caching it on first
    ''' request; any other value, Nothing included, gets a new uncached presenter on every call.
    ''' </summary>
    Protected Function GetOrCreateContentPresenter(value As Object) As ContentPresenter
        Dim target = TryCast(value, ContentViewModelBase)
        Dim presenter As New ContentPresenter

        If target Is Nothing Then
            presenter.Content = target
            Return presenter
        End If

        If _contentPresenterCache.ContainsKey(target) Then
            presenter = _contentPresenterCache(target)
        Else
            presenter.Content = target
            _contentPresenterCache.Add(target, presenter)
        End If

        Return presenter
    End Function

    ''' <summary>
    ''' Only transitions implementing INavigationAware are told the direction; any other transition
    ''' keeps its own setting.
    ''' </summary>
    Private Sub DetectTransitionDirection()
        Dim navigationAware = TryCast(TransitionPresenter.Transition, INavigationAware)
        If navigationAware IsNot Nothing Then
            If GoForward Then
                navigationAware.GoForward()
            Else
                navigationAware.GoBackward()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Indexes straight into Children, so the visual children are exactly the Children entries.
    ''' </summary>
    Protected Overrides Function GetVisualChild(index As Integer) As Media.Visual
        If index < 0 OrElse index >= Children.Count Then
            Throw New ArgumentOutOfRangeException("index")
        End If
        Return Children(index)
    End Function

    ''' <summary>
    ''' Reports zero while Children is Nothing.
    ''' </summary>
    Protected Overrides ReadOnly Property VisualChildrenCount As Integer
        Get
            Return If(Children IsNot Nothing, Children.Count, 0)
        End Get
    End Property

    Private Shared Sub OnDataTemplateListChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim presenter = TryCast(d, NavigationPresenter)
        If presenter IsNot Nothing Then
            presenter.PreloadDataTemplates()
        End If
    End Sub

    ''' <summary>
    ''' Called each time ViewModelLocator is assigned, so implementations may run more than once.
    ''' </summary>
    Public MustOverride Sub PreloadDataTemplates()

    Public Property Children As UIElementCollection
End Class

''' <summary>
''' Uses the shared switching behaviour and preloads nothing.
''' </summary>
Public Class MeasurementNavigationPresenter
    Inherits NavigationPresenter

    Public Overrides Sub PreloadDataTemplates()

    End Sub
End Class

Public Class SessionNavigationPresenter
    Inherits NavigationPresenter

    ''' <summary>
    ''' Needs ViewModelLocator and its MainWindowViewModel to be non-Nothing; if SessionViewModel is
    ''' a ContentViewModelBase, this presenter is the cached one that later navigation to it reuses.
    ''' </summary>
    Public Overrides Sub PreloadDataTemplates()
        Dim pres = GetOrCreateContentPresenter(ViewModelLocator.MainWindowViewModel.SessionViewModel)

        If Not TransitionPresenter.Items.Contains(pres) Then
            TransitionPresenter.Items.Add(pres)
        End If

        ' Hidden keeps the presenter in layout but not drawn until a transition brings it in.
        pres.Visibility = Visibility.Hidden
    End Sub
End Class

''' <summary>
''' Forward navigation slides right-to-left and backward slides left-to-right; an instance of this
''' class is the default value of Transition.
''' </summary>
<CLSCompliant(False)>
Public Class NavigationSlideTransition
    Inherits SlideTransition
    Implements INavigationAware

    Public Sub GoBackward() Implements INavigationAware.GoBackward
        Direction = Direction.LeftToRight
    End Sub

    Public Sub GoForward() Implements INavigationAware.GoForward
        Direction = Direction.RightToLeft
    End Sub
End Class
End Namespace
