Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' The reverse of IdTupleDictionary.Convert: nested IdTupleDictionary values become
''' KeyValueDictionary recursively, other values are added unchanged. Nothing yields an empty
''' dictionary.
''' </summary>
Public NotInheritable Class KeyValueDictionaryConverter

    Private Sub New()
    End Sub

    Public Shared Function Convert(input As IdTupleDictionary) As KeyValueDictionary
        Dim newDictionary As New KeyValueDictionary
        If input IsNot Nothing Then
            For Each valuePair As KeyValuePair(Of String, Object) In input
                If TypeOf valuePair.Value Is IdTupleDictionary Then
                    newDictionary.Add(valuePair.Key, Convert(DirectCast(valuePair.Value, IdTupleDictionary)))
                Else
                    newDictionary.Add(valuePair.Key, valuePair.Value)
                End If
            Next
        End If
        Return newDictionary
    End Function

End Class
