''' <summary>
''' Arguments that contains the progress value probably between 0.0 and 1.0.
''' </summary>
Public Class ProgressChangedEventArgs
   Inherits EventArgs

   ''' <summary>
   ''' No range check is made, so consumers cannot rely on values staying within 0.0 to 1.0.
   ''' </summary>
   Public ReadOnly Property Progress As Double

   ''' <summary>
   ''' Initializes a new instance of the <see cref="ProgressChangedEventArgs"/> class.
   ''' </summary>
   ''' <param name="progress">The progress.</param>
   Public Sub New(progress As Double)
      Me.Progress = progress
   End Sub
End Class
