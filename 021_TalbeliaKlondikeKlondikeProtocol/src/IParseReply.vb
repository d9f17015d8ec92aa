''' <summary>
''' Represents a an interface to a parser that interprets a reply.
''' </summary>
Public Interface IParseReply

   ''' <summary>
   ''' Gets the results.
   ''' </summary>
   ''' <returns>The output of normalized items of the reply.</returns>
   Function GetResults(reply As String) As KeyValueDictionary

   ''' <summary>
   ''' Builds the document.
   ''' </summary>
   ''' <param name="elements">The elements of data to write to document.</param>
   ''' <returns>The string representing the document.</returns>
   Function BuildDocument(elements As KeyValueDictionary) As String
End Interface
