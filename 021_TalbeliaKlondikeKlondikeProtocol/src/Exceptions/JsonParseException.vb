Namespace Exceptions
''' <summary>
''' Represent an error while trying to parse JSON.
''' </summary>
Public Class JsonParseException
   Inherits Exception


   ''' <summary>
   ''' Initializes a new instance of the <see cref="JsonParseException"/> class with default values.
   ''' </summary>
   Public Sub New()
      ' Derives from Exception, not MeasurementProtocolException, so handlers catching the
      ' protocol base class do not catch JSON parse errors.
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="JsonParseException"/> class with the specified message.
   ''' </summary>
   Public Sub New(message As String)
      MyBase.New(message)
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="JsonParseException"/> class with the specified message and inner exception.
   ''' </summary>
   Public Sub New(message As String, inner As Exception)
      MyBase.New(message, inner)
   End Sub
End Class
End Namespace
