''' <summary>
''' Converts a KeyValueDictionary into a new IdTupleDictionary: each nested KeyValueDictionary value
''' is converted recursively, other values, including lists holding dictionaries, are added
''' unchanged, and a Nothing input yields an empty dictionary.
''' </summary>
Public Class IdTupleDictionary
    Inherits System.Collections.Generic.Dictionary(Of String, Object)


    Public Shared Function Convert(input As KeyValueDictionary) As IdTupleDictionary
        Dim newDictionary As New IdTupleDictionary
        If input IsNot Nothing Then
            For Each valuePair As KeyValuePair(Of String, Object) In input
                If TypeOf valuePair.Value Is KeyValueDictionary Then
                    newDictionary.Add(valuePair.Key, Convert(valuePair.Value))

                Else
                    newDictionary.Add(valuePair.Key, valuePair.Value)

                End If
            Next

        End If

        Return newDictionary

    End Function

End Class
