''' <summary>
''' Represents a dictionary of a key value pair.
''' </summary>
Public Class KeyValueDictionary
   Inherits Dictionary(Of String, Object)
End Class
