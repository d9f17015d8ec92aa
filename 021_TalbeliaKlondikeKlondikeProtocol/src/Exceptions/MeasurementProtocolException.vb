Namespace Exceptions
''' <summary>
''' Provides base class for all exceptions.
''' </summary>
Public MustInherit Class MeasurementProtocolException
   Inherits Exception

   ''' <summary>
   ''' Initializes a new instance of the <see cref="MeasurementProtocolException"/> class.
   ''' </summary>
   Protected Sub New()
      ' The class is MustInherit with Protected constructors; every exception in this namespace
      ' derives from it except JsonParseException.
      MyBase.New
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="MeasurementProtocolException"/> class by specifying the message.
   ''' </summary>
   ''' <param name="message">The message.</param>
   Protected Sub New(message As String)
      MyBase.New(message)
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="MeasurementProtocolException"/> class by specifying both the message and an inner exception.
   ''' </summary>
   ''' <param name="message">The message.</param>
   ''' <param name="inner">The inner.</param>
   Protected Sub New(message As String, inner As Exception)
      MyBase.New(message, inner)
   End Sub
End Class
End Namespace
