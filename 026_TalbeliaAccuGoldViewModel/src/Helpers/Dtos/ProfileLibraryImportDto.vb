' Plain data shapes for Newtonsoft.Json to fill: a checksum pair, plus a payload whose header
' carries file type, schema, version and release strings.
Imports Newtonsoft.Json

Namespace Helpers.Dtos

    Public Class ProfileLibraryImportDto
        Public Crc As String
        ''' <summary>
        ''' The JSON key contains a hyphen, so the attribute maps it onto this field.
        ''' </summary>
        <JsonProperty("crc-root")>
        Public CrcRoot As String
        Public Payload As ProfileLibraryImportPayload
    End Class

    Public Class ProfileLibraryImportPayload
        Public Header As ProfileLibraryImportHeader
    End Class

    Public Class ProfileLibraryImportHeader
        Public FileType As String
        Public SchemaVersion As String
        Public FileVersion As String
        Public ReleaseDate As String
    End Class
End Namespace
