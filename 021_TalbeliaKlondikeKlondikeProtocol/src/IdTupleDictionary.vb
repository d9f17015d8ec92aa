''' <summary>
''' Represents a dictionary of elements and adds the needed methods to work with.
''' </summary>
Public Class IdTupleDictionary
   Inherits Dictionary(Of String, Object)

   Public Shared Function Convert(input As KeyValueDictionary) As IdTupleDictionary

      Dim result As New IdTupleDictionary

      ' Nothing input gives an empty dictionary, never Nothing.
      If input IsNot Nothing Then
         For Each keyValue In input
            ' Nested dictionaries convert recursively; a KeyValueDictionary held inside a list
            ' stays unconverted.
            If TypeOf keyValue.Value Is KeyValueDictionary Then
               result.Add(keyValue.Key, Convert(DirectCast(keyValue.Value, KeyValueDictionary)))
            Else
               result.Add(keyValue.Key, keyValue.Value)
            End If
         Next
      End If

      Return result
   End Function

End Class
