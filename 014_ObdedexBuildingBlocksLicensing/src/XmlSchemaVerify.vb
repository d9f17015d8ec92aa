Imports System.Xml.Schema

''' <summary>
''' Checks an XML document against a set of schemas.
''' </summary>
Public Class XmlSchemaVerify

    Private Shared Function CreateSchemaSet(schemas As IEnumerable(Of XDocument)) As XmlSchemaSet
        Dim schemaSet As New XmlSchemaSet()
        For Each schema In schemas
            Using reader = schema.CreateReader()
                ' Nothing as the handler makes a malformed schema throw here instead of being
                ' reported.
                schemaSet.Add(XmlSchema.Read(reader, Nothing))
            End Using
        Next
        ' Compile resolves references between the schemas, so a type from one can be used by
        ' another; an inconsistent set throws here.
        schemaSet.Compile()
        Return schemaSet
    End Function

    ''' <summary>
    ''' Throws XmlSchemaValidationException at the first error.
    ''' </summary>
    Public Sub ValidateAgainSchema(document As XDocument, schemas As IEnumerable(Of XDocument))
        document.Validate(CreateSchemaSet(schemas), Nothing)
    End Sub

    Public Function IsValidXmlDocument(document As XDocument, schemas As IEnumerable(Of XDocument)) As Boolean
        Dim valid = True
        ' The handler replaces throwing: each error or warning clears the flag and validation runs
        ' on to the end. A faulty schema still throws from CreateSchemaSet.
        document.Validate(CreateSchemaSet(schemas), Sub(sender, e) valid = False)
        Return valid
    End Function
End Class
