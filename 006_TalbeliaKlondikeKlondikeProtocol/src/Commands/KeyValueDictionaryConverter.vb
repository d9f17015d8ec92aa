Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' The reverse of IdTupleDictionary.Convert: nested IdTupleDictionary values become
''' KeyValueDictionary recursively, other values are added unchanged. Nothing yields an empty
''' dictionary.
''' </summary>
Public NotInheritable Class KeyValueDictionaryConverter

    Private Sub New()
    End Sub

    Public Shared Function Convert(input As IdTupleDictionary) As KeyValueDictionary
        Dim result As New KeyValueDictionary
        If input IsNot Nothing Then
            For Each keyValue In input
                If TypeOf keyValue.Value Is IdTupleDictionary Then
                    result.Add(keyValue.Key, Convert(DirectCast(keyValue.Value, IdTupleDictionary)))
                Else
                    result.Add(keyValue.Key, keyValue.Value)
                End If
            Next
        End If
        Return result
    End Function

End Class
End Namespace
