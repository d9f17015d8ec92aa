''' <summary>
''' Defines an item that is to be shown in the sensorinfo dialog.
''' </summary>
Public Class SensorInfoDialogItem
    ''' <summary>
    ''' Plain holder without change notification; edits made after binding do not refresh the view.
    ''' </summary>
    Public Property SensorName As String
    Public Property ItemName As String
    Public Property ItemValue As String
End Class
