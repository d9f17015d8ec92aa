''' <summary>
''' Carries the Double progress value raised through IReportProgress.ProgressChanged events.
''' </summary>
Public Class ProgressChangedEventArgs
    Inherits EventArgs

    Public ReadOnly Property Progress As Double

    Public Sub New(progress As Double)
        Me.Progress = progress

    End Sub


End Class
