Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Converters
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.Services

''' <summary>
''' Keeps the session's measurement list scrolled to the selection when measurements are added, when
''' the selection changes and when the control is shown again.
''' </summary>
Public Class QuickList
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Registrieren, damit der Scroll in der Liste funktioniert
        Messenger.Default.Register(Of MeasurementAddedToSessionMessage)(Me, AddressOf OnSessionChangedMessage)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' A hidden list is skipped here; the IsVisibleChanged handler scrolls to the selection once
    ''' the control is shown.
    ''' </summary>
    Private Sub OnSessionChangedMessage(msg As MeasurementAddedToSessionMessage)
        Try
            ' Wenn die View nicht selektiert ist, darf die Meldung nicht interpretiert werden.
            ' Allenfalls muss die Position gemerkt und beim Wiederherstellen der Sichtbarkeit
            ' nachgeschoben werden. Damit dies nicht bei jeder Messung selektiert werden muss
            ' wird ein Event bei Show geworfen....
            If Not IsVisible Then Return

            ' Scroll automatisch auf die erste Messung folgend nach zuoberst der Liste
            If NavMeasurements.SelectedItem IsNot Nothing Then
                Dim selectedMeasurement As Object = NavMeasurements.SelectedItem

                ' Alle Messungen bis zur aktuell angezeigten suchen
                Dim allPreceding = New FilterSessionForAllChildrenOfMeasurementConverter().Convert(msg.Session, Nothing, selectedMeasurement, Nothing)

                ' The selected item goes to the converter as its parameter. If the converter
                ' returns any single measurements, the last one is scrolled into view; otherwise
                ' the selected item itself is.
                Dim singleMeasurements = CType(allPreceding, IEnumerable(Of Measurement.SingleMeasurement))
                If singleMeasurements.Any() Then selectedMeasurement = singleMeasurements.Last()
                ' Die erste laut Ordnung gibt die oberste letzte

                NavMeasurements.ScrollIntoView(selectedMeasurement)
            End If
        Catch ex As Exception
            ' Debug.Print writes only in debug builds, so failures here are silent in release
            ' builds.
            Debug.Print(ex.ToLogString())
        End Try
    End Sub

    Private Sub NavMeasurementsSelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles NavMeasurements.SelectionChanged
        Try
            If NavMeasurements.SelectedItem IsNot Nothing AndAlso
                e.AddedItems.Count > 0 Then
                ' Only the first newly selected item is scrolled to. A cleared selection leaves
                ' the scroll position unchanged.
                Dim selectedMeasurement As Object = e.AddedItems(0)
                NavMeasurements.ScrollIntoView(selectedMeasurement)
            End If
        Catch ex As Exception
            Debug.Print(ex.ToLogString())
        End Try
    End Sub

    Private Sub QuickList_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        Try
            ' Catches up on the scrolling that was skipped while the control was hidden.
            If Me.IsVisible AndAlso
                NavMeasurements.SelectedItem IsNot Nothing Then
                NavMeasurements.ScrollIntoView(NavMeasurements.SelectedItem)
            End If
        Catch ex As Exception
            Debug.Print(ex.ToLogString())
        End Try
    End Sub

End Class
