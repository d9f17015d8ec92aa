' GenericMessage carrying an Integer index as Content; there is no range check, so negative values
' pass through.
Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Measurement

    Public Class RequestChangeSelectedMeasurementMessageByIndex
        Inherits GenericMessage(Of Integer)

        Public Sub New(index As Integer)
            MyBase.New(index)
        End Sub
    End Class
End Namespace
