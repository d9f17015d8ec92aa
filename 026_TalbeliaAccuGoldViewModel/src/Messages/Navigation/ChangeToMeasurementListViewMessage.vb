' Empty plain class that carries no data; its type alone identifies the request.
Namespace Messages.Navigation
    Public Class ChangeToMeasurementListViewMessage
    End Class

End Namespace
