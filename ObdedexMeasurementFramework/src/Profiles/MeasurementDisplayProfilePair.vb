Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

Namespace Profiles
    ''' <summary>
    ''' A measurement shown through a profile. ProfileMeasurementItems holds, for each result of
    ''' the profile in its order, the measurement's item, or an empty item where the measurement
    ''' has none. It is built anew (and PropertyChanged raised) when the measurement, the profile,
    ''' the profile's results or the measurement's items change.
    ''' </summary>
    Public Class MeasurementDisplayProfilePair
        Implements INotifyPropertyChanged

        Private _measurement As SingleMeasurement
        Private _profile As ViewingProfile
        Private _profileMeasurementItems As New MeasurementItemCollection()

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property Measurement As SingleMeasurement
            Get
                Return _measurement
            End Get
            Set(value As SingleMeasurement)
                ' The old measurement's handler is removed before the field is replaced, so item
                ' changes of a measurement no longer shown do not rebuild this pair.
                If _measurement IsNot Nothing Then RemoveHandler _measurement.MeasurementItemCollection.CollectionChanged, AddressOf OnSourceChanged
                _measurement = value
                If _measurement IsNot Nothing Then AddHandler _measurement.MeasurementItemCollection.CollectionChanged, AddressOf OnSourceChanged
                ' Measurement is announced before Rebuild, so listeners see this change first and
                ' then the one for ProfileMeasurementItems.
                OnPropertyChanged(NameOf(Measurement))
                Rebuild()
            End Set
        End Property

        Public Property Profile As ViewingProfile
            Get
                Return _profile
            End Get
            Set(value As ViewingProfile)
                If _profile IsNot Nothing Then
                    RemoveHandler _profile.Items.CollectionChanged, AddressOf OnSourceChanged
                    RemoveHandler _profile.PropertyChanged, AddressOf OnProfilePropertyChanged
                End If
                _profile = value
                If _profile IsNot Nothing Then
                    ' Both the triple list and the profile's own properties are watched. SetLayout
                    ' raises Rows and Columns one after the other, so one automatic adjustment
                    ' rebuilds at least twice, each time in full.
                    AddHandler _profile.Items.CollectionChanged, AddressOf OnSourceChanged
                    AddHandler _profile.PropertyChanged, AddressOf OnProfilePropertyChanged
                End If
                OnPropertyChanged(NameOf(Profile))
                Rebuild()
            End Set
        End Property

        Public ReadOnly Property ProfileMeasurementItems As MeasurementItemCollection
            Get
                Return _profileMeasurementItems
            End Get
        End Property

        ''' <summary>
        ''' Sender and event arguments are ignored: any change leads to a complete rebuild.
        ''' </summary>
        Private Sub OnSourceChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            Rebuild()
        End Sub

        Private Sub OnProfilePropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            Rebuild()
        End Sub

        ''' <summary>
        ''' A new collection is built instead of editing the old one, so a binding gets a new object
        ''' with the notification. Example: profile triples A, B, C and a measurement holding A and
        ''' C give A's item, an empty item for B, then C's item. With no profile the result is
        ''' empty; with a profile but no measurement every place is empty.
        ''' </summary>
        Private Sub Rebuild()
            Dim items As New MeasurementItemCollection()
            If _profile IsNot Nothing Then
                For Each triple In _profile.Items
                    If _measurement IsNot Nothing AndAlso _measurement.MeasurementItemCollection.Contains(triple) Then
                        items.Add(_measurement.MeasurementItemCollection(triple))
                    Else
                        ' The placeholder keeps the profile's triple, so each position still
                        ' matches the profile's order.
                        items.Add(New MeasurementItem(New ValueEmpty(), triple))
                    End If
                Next
            End If
            ' The field is set before the event is raised, so handlers reading
            ' ProfileMeasurementItems get the new collection.
            _profileMeasurementItems = items
            OnPropertyChanged(NameOf(ProfileMeasurementItems))
        End Sub

        Private Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
