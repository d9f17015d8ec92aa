''' <summary>
''' Defines an interface that a class can report progress changed events.
''' </summary>
Public Interface IReportProgress

   ''' <summary>
   ''' Occurs when when progress changed.
   ''' </summary>
   Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs)
End Interface
