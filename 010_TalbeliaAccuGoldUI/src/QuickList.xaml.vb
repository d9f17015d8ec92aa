Imports System.Windows
Imports System.Windows.Controls

Public Class QuickList
 Public Sub New()
  InitializeComponent()
 End Sub

#Region "ui events"
 Private Sub NavMeasurementsSelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles NavMeasurements.SelectionChanged
  Try
   ' Scrolls to the first newly added item; any exception from the list is ignored.
   If Not NavMeasurements.SelectedItem Is Nothing AndAlso e.AddedItems.Count > 0 Then
    NavMeasurements.ScrollIntoView(e.AddedItems(0))
   End If
  Catch ex As Exception
   'Could bei out of range or similar, no furhter need to do something here
  End Try
 End Sub

 Private Sub QuickList_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) _
  Handles Me.IsVisibleChanged
  Try
   ' Brings the current selection back into view whenever the list becomes visible.
   If Me.IsVisible Then
    NavMeasurements.ScrollIntoView(NavMeasurements.SelectedItem)
   End If
  Catch ex As Exception
   'Could be out of range or similar, no furhter need to do something here
  End Try
 End Sub
#End Region

#Region "properties"
#End Region
End Class
