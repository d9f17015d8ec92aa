Namespace Exceptions
''' <summary>
''' A long running operation is requested to be cancel.
''' </summary>
<System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
Public Class CommandCanceledException
   Inherits MeasurementProtocolException

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandCanceledException"/> class with default values.
   ''' </summary>
   Public Sub New()
      ' Derives from MeasurementProtocolException, not CommandFailedException, so a handler for
      ' failed commands does not catch a cancellation.
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandCanceledException"/> class with the specified message.
   ''' </summary>
   ''' <param name="message">The message to display with this exception.</param>
   Public Sub New(message As String)
      MyBase.New(message)
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandCanceledException"/> class with the specified message and inner exception.
   ''' </summary>
   ''' <param name="message">The message to display with this exception.</param>
   ''' <param name="inner">The inner exception.</param>
   Public Sub New(message As String, inner As Exception)
      ' Keeps the inner exception so the cause that interrupted the operation stays attached.
      MyBase.New(message, inner)
   End Sub
End Class
End Namespace
