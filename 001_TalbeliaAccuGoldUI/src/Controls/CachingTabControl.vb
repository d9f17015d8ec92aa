' Extends the tab control so that each content view model keeps one ContentPresenter for the life
' of the control. Switching tabs swaps that cached presenter into the template's ContentPanel
' border instead of building new content. Once the template is applied, presenters for the tabs in
' HeaderPanel are created up front. After that, each selection change and the first completed
' container generation put the selected tab's presenter into the border. If the template has no
' ContentPanel, no swapping happens.
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Controls
    Public Class CachingTabControl
        Inherits TabControl
        ''' <summary>
        ''' Keyed by view model and never trimmed, so cached presenters live as long as the control.
        ''' </summary>
        Private ReadOnly _contentPresenterCache As New Dictionary(Of ContentViewModelBase, ContentPresenter)()
        Private _contentPanel As Border = Nothing

        Public Sub New()
            ' The selected container may not exist yet when the control is built; once generation
            ' completes, the handler unhooks itself and shows the selection once.
            AddHandler ItemContainerGenerator.StatusChanged, AddressOf OnItemContainerGeneratorStatusChanged
        End Sub

        Private Sub OnItemContainerGeneratorStatusChanged(sender As Object, e As EventArgs)
            If ItemContainerGenerator.Status = GeneratorStatus.ContainersGenerated Then
                RemoveHandler ItemContainerGenerator.StatusChanged, AddressOf OnItemContainerGeneratorStatusChanged
                UpdateSelectedItem()
            End If
        End Sub

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            _contentPanel = DirectCast(GetTemplateChild("ContentPanel"), Border)
            PreloadCache()
        End Sub

        Private Sub PreloadCache()
            Dim header = DirectCast(GetTemplateChild("HeaderPanel"), TabPanel)

            If header IsNot Nothing Then
                For Each tab As TabItem In header.Children
                    GetOrCreateContentPresenter(tab.Content)
                Next
            End If
        End Sub

        Protected Overrides Sub OnSelectionChanged(e As SelectionChangedEventArgs)
            MyBase.OnSelectionChanged(e)
            UpdateSelectedItem()
        End Sub

        Public Sub UpdateSelectedItem()
            If _contentPanel IsNot Nothing Then

                Dim contentItem = GetCurrentContent()
                Dim cp = GetOrCreateContentPresenter(contentItem)
                ' Gives the incoming presenter the size of the child it replaces before it enters
                ' the border.
                cp.RenderSize = _contentPanel.Child.RenderSize

                _contentPanel.Child = cp
            End If
        End Sub

        Private Function GetCurrentContent() As ContentViewModelBase
            Dim tabItem = GetSelectedTabItem()
            Return TryCast(tabItem?.Content, ContentViewModelBase)
        End Function

        Protected Function GetSelectedTabItem() As TabItem
            Dim selectedItem = Me.SelectedItem

            If selectedItem Is Nothing Then
                Return Nothing
            End If

            Dim selectedTabItem = DirectCast(selectedItem, TabItem)

            If selectedTabItem Is Nothing Then
                selectedTabItem = DirectCast(ItemContainerGenerator.ContainerFromIndex(SelectedIndex), TabItem)
            End If

            Return selectedTabItem
        End Function

        Protected Function GetOrCreateContentPresenter(value As Object) As ContentPresenter
            Dim contentItem = TryCast(value, ContentViewModelBase)
            Dim cp = New ContentPresenter()

            ' Content that isn't a view model, including Nothing, gets a throwaway presenter and
            ' is never cached, since a Dictionary can't take a Nothing key.
            If contentItem Is Nothing Then
                cp.Content = contentItem
            ElseIf _contentPresenterCache.ContainsKey(contentItem) Then
                cp = _contentPresenterCache(contentItem)
            Else
                cp.Content = contentItem
                _contentPresenterCache.Add(contentItem, cp)
            End If

            Return cp
        End Function
    End Class
End Namespace
