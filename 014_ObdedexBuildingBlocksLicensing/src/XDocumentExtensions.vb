Imports System.Runtime.CompilerServices
Imports System.Xml

Public Module XDocumentExtensions

    ''' <summary>
    ''' The same document as an XmlDocument, whitespace kept, as signature checks need it.
    ''' </summary>
    <Extension>
    Public Function ToXmlDocument(document As XDocument) As XmlDocument
        Dim result As New XmlDocument() With {.PreserveWhitespace = True}
        Using reader = document.CreateReader()
            result.Load(reader)
        End Using
        Return result
    End Function
End Module
