Namespace Exceptions
''' <summary>
''' Represents an exception thrown when operation requested failed.
''' </summary>
Public Class CommandFailedException
   Inherits MeasurementProtocolException

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandFailedException"/> class with default values.
   ''' </summary>
   Public Sub New()
      ' CommandErrorInReplyException derives from this, so catching CommandFailedException also
      ' catches errors reported in a reply.
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandFailedException" /> class with the specified message.
   ''' </summary>
   ''' <param name="message">The message.</param>
   Public Sub New(message As String)
      MyBase.New(message)
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandFailedException" /> class with the specified message and inner exception.
   ''' </summary>
   ''' <param name="message">The message.</param>
   ''' <param name="inner">The inner.</param>
   Public Sub New(message As String, inner As Exception)
      ' Keeps the inner exception so the underlying cause stays attached to the command failure.
      MyBase.New(message, inner)
   End Sub
End Class
End Namespace
