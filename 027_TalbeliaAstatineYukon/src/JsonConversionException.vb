''' <summary>
''' Exception type for JSON conversion failures; its constructors are Friend, so only this assembly
''' can create it.
''' </summary>
Public Class JsonConversionException
  Inherits Exception

  Friend Sub New()
  End Sub

  Friend Sub New(message As String)
    MyBase.New(message)
  End Sub

  Friend Sub New(message As String, innerException As Exception)
    MyBase.New(message, innerException)
  End Sub
End Class
