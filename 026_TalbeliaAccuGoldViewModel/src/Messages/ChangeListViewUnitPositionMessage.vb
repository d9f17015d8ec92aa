' Carries a UnitPosition value as Content for placing units in the list view.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class ChangeListViewUnitPositionMessage : Inherits GenericMessage(Of UnitPosition)

    Public Sub New(value As UnitPosition)
        MyBase.New(value)
    End Sub
End Class
End Namespace
