Imports System.Runtime.Serialization
Imports System.Xml
Imports System.IO
Imports System.Xml.Linq
Imports System.Text
Imports Obdedex.LogWrapper

''' <summary>
''' Provides Helper methods for serializing instances to file or XML.
''' </summary>
''' <remarks></remarks>
Public Class SerializerHelper

    Private Shared ReadOnly Log As Logger = New Logger("Talbelia.Devices.SerializerHelper")

    ''' <summary>
    ''' Only shared members are used, so the private constructor keeps the class from being
    ''' instantiated.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Deserializes an instance from a file
    ''' </summary>
    ''' <typeparam name="T">The type of the instance</typeparam>
    ''' <param name="fileName">The full qualified file name</param>
    ''' <returns>The deserialized instance</returns>
    ''' <remarks></remarks>
    Public Shared Function FromFile(Of T)(fileName As String) As T
        ' The existence check runs first so a missing file is logged and reported as an
        ' ArgumentException on fileName.
        If (Not File.Exists(fileName)) Then
            Log.Log(LogLevel.Error, "File {0} does not exist!", fileName)
            Throw New ArgumentException("File does not exist.", "fileName")
        End If
        Dim streamReader As Stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        Dim serializer = New DataContractSerializer(GetType(T))
        ' ReadObject returns Object, and the assignment converts it to T at run time. The root
        ' element must match T's data contract name and namespace, or ReadObject throws.
        Dim instance As T
        Try
            instance = serializer.ReadObject(streamReader)
        Finally
            streamReader.Close()
        End Try
        Return instance
    End Function

    ''' <summary>
    ''' Serializes an instance to a file.
    ''' </summary>
    ''' <typeparam name="T">The type of the instance</typeparam>
    ''' <param name="fileName">The full qualified filename</param>
    ''' <param name="instance">The instance to be serialized</param>
    ''' <remarks></remarks>
    Public Shared Sub ToFile(Of T)(fileName As String, instance As T)
        ' FileMode.Create overwrites an existing file of the same name.
        Dim streamWriter As Stream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
        Dim serializer = New DataContractSerializer(GetType(T))
        Try
            serializer.WriteObject(streamWriter, instance)
        Finally
            streamWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Converts a given instance to a XElement
    ''' </summary>
    ''' <typeparam name="T">The type of the instance</typeparam>
    ''' <param name="instance">The instance to be converted.</param>
    ''' <returns>The XElement</returns>
    ''' <remarks>This method should be used when the given instance should be serialized as a subclass.
    ''' The XElement will not contain a XDeclaration</remarks>
    Public Shared Function ToXml(Of T)(instance As T) As XElement
        Dim stringWriter = New StringBuilder()
        ' The declaration is omitted so the text parses into an element that can be placed inside
        ' another document.
        Dim sttings = New XmlWriterSettings() With {.OmitXmlDeclaration = True}
        Dim writer = XmlWriter.Create(stringWriter, sttings)
        Dim serializer = New DataContractSerializer(GetType(T))
        serializer.WriteObject(writer, instance)
        ' The writer must be flushed and closed before the builder is read, or buffered output is
        ' missing and Parse fails on incomplete XML.
        writer.Flush()
        writer.Close()
        Return XElement.Parse(stringWriter.ToString())
    End Function

    ''' <summary>
    ''' Converts a given instance to a XElement including XDeclaration
    ''' </summary>
    ''' <typeparam name="T">The type of the instance</typeparam>
    ''' <param name="instance">The instance to be converted.</param>
    ''' <returns>The XElement</returns>
    ''' <remarks></remarks>
    Public Shared Function ToXmlWithDeclarations(Of T)(instance As T) As XElement
        Dim stringWriter = New StringBuilder()
        Dim writer = XmlWriter.Create(stringWriter)
        Dim serializer = New DataContractSerializer(GetType(T))
        serializer.WriteObject(writer, instance)
        writer.Flush()
        writer.Close()
        Return XElement.Parse(stringWriter.ToString())
    End Function

    ''' <summary>
    ''' Constructs an instance of a given XElement
    ''' </summary>
    ''' <typeparam name="T">The type of the instance</typeparam>
    ''' <param name="xmlElement">The XElement</param>
    ''' <returns>The instance</returns>
    ''' <remarks></remarks>
    Public Shared Function FromXml(Of T)(xmlElement As XElement) As T
        ' The element is written out as text and read again, so ReadObject sees only what ToString
        ' emits. The root name and namespace must match T's data contract.
        Dim reader As XmlReader = XmlReader.Create(New StringReader(xmlElement.ToString()))
        Dim serializer = New DataContractSerializer(GetType(T))
        Dim instance As T = serializer.ReadObject(reader)
        reader.Close()
        Return instance
    End Function
    ''' <summary>
    ''' This works like FromXml but takes raw XML text, which may start with a declaration.
    ''' </summary>
    Public Shared Function FromString(Of T)(xmlText As String) As T
        Dim reader As XmlReader = XmlReader.Create(New StringReader(xmlText))
        Dim serializer = New DataContractSerializer(GetType(T))
        Dim instance As T = serializer.ReadObject(reader)
        reader.Close()
        Return instance
    End Function

End Class
