' Wraps DataContractSerializer to turn objects of a given type into XML and back, through files,
' XElement trees or strings. Each call builds a fresh serializer for GetType(T), so a round trip
' needs the same T on both sides. The logger is the only state shared across calls.
Imports System.IO
Imports System.IO.Abstractions
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Linq
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.MultiSensorCalibration
Public NotInheritable Class SerializerHelper
    Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger("Talbelia.Devices.SerializerHelper")

    ''' <summary>
    ''' The private constructor keeps the class from being instantiated outside itself.
    ''' </summary>
    Private Sub New()
    End Sub

    <Obsolete("Test only")>
    Public Shared Function FromFile(Of T)(fileName As String) As T
        ' A missing file is logged as an error before FileNotFoundException is raised.
        If Not IO.File.Exists(fileName) Then
            Log.Log(Obdedex.LogWrapper.LogLevel.Error, "File {0} does not exist!", fileName)
            Throw New FileNotFoundException("Not found", fileName)
        End If
        Dim ds As DataContractSerializer
        Using fileStream As New FileStream(fileName, FileMode.Open, FileAccess.Read)

            ds = New DataContractSerializer(GetType(T))
            Dim xmlobject As T = ds.ReadObject(fileStream)
            fileStream.Close()
            Return xmlobject
        End Using
    End Function

    Public Shared Sub ToFile(Of T)(fileName As String, instance As T)
        ' FileMode.Create overwrites an existing file or creates a new one.
        Using fileStream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            Dim ds As New DataContractSerializer(GetType(T))
            ds.WriteObject(fileStream, instance)
        End Using
    End Sub

    Public Shared Function ToXml(Of T)(instance As T) As XElement
        Dim sb As New StringBuilder
        ' Writes the output into the StringBuilder without an XML declaration, then parses it into
        ' an XElement.
        Dim xws As New XmlWriterSettings With {.OmitXmlDeclaration = True}
        Dim xr As XmlWriter = Xml.XmlWriter.Create(sb, xws)

        Dim ds As New DataContractSerializer(GetType(T))
        ds.WriteObject(xr, instance)
        ' The writer is flushed and closed before the text is read, so no buffered output is
        ' missing from the StringBuilder.
        xr.Flush()
        xr.Close()
        Return XElement.Parse(sb.ToString)
    End Function
    Public Shared Function ToXmlWithDeclarations(Of T)(instance As T) As XElement
        Dim sb As New StringBuilder
        ' Uses default writer settings, so the text carries an XML declaration before it is
        ' parsed.
        Dim xr As XmlWriter = Xml.XmlWriter.Create(sb)

        Dim ds As New DataContractSerializer(GetType(T))
        ds.WriteObject(xr, instance)
        xr.Flush()
        xr.Close()
        Return XElement.Parse(sb.ToString)
    End Function

    Public Shared Function FromXml(Of T)(xmlElement As XNode) As T
        ' Reads directly from the node's own reader, which the Using block disposes.
        Using xr As XmlReader = xmlElement.CreateReader
            Dim ds As New DataContractSerializer(GetType(T))
            Return CType(ds.ReadObject(xr), T)
        End Using
    End Function

    Public Shared Function FromString(Of T)(xmlText As String) As T
        ' Parses the XML text through a StringReader and converts the deserialized object to T.
        Dim tr As TextReader = New StringReader(xmlText)
        Dim xr As XmlReader = xml.XmlReader.Create(tr)
        Dim ds As New DataContractSerializer(GetType(T))
        Dim xmlobject As T = ds.ReadObject(xr)
        xr.Close()
        Return xmlobject
    End Function
End Class
End Namespace
