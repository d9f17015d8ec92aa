' Holds one sensor-related name and value line for the info dialog.
Namespace ViewModels.AboutDialog
    Public Class SensorInfoDialogItem
        Public Property SensorName() As String
        Public Property ItemName() As String
        Public Property ItemValue() As String

    End Class
End Namespace
