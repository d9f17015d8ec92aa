''' <summary>
''' Code-behind for the toast control, which declares no members here.
''' </summary>
Public Class ToastControl


End Class
