Imports System.Xml
Imports System.Runtime.Serialization
Imports Obdedex.BuildingBlocks.Serializator.Serializator

Namespace Serializator
''' <summary>
''' Wraps DataContractSerializer with a fixed root name and namespace and a known-type list. On
''' write, it adds ContractResolver type attributes to the root element, so a reader can recover the
''' concrete type without knowing it in advance.
''' </summary>
Public Class TypeSerializer

    Private ReadOnly _name As String
    Private ReadOnly _nameSpace As String
    Private ReadOnly _knownTypes As IEnumerable(Of Type)

    Public Sub New(name As String, [namespace] As String)
        Me.New(name, [namespace], New List(Of Type)())
    End Sub

    ''' <summary>
    ''' The name must be non-empty; an empty namespace string is allowed, and only Nothing is
    ''' rejected.
    ''' </summary>
    Public Sub New(name As String, [namespace] As String, knownTypes As IEnumerable(Of Type))
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentNullException("name")
        End If
        If [namespace] Is Nothing Then
            Throw New ArgumentNullException("namespace")
        End If
        If knownTypes Is Nothing Then
            Throw New ArgumentNullException("knownTypes")
        End If

        _name = name
        _nameSpace = [namespace]
        _knownTypes = knownTypes
    End Sub

    Public Sub WriteObject(writer As XmlWriter, graph As Object)
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        If graph Is Nothing Then
            Throw New ArgumentNullException("graph")
        End If

        ' A serializer is built on each call for the runtime type of graph, not for a declared
        ' type.
        Dim serz As DataContractSerializer = New DataContractSerializer(graph.[GetType](), _name, _nameSpace, _knownTypes)
        ' Attributes can be added only while the root start tag is open, so the type attributes go
        ' between WriteStartObject and WriteObjectContent.
        serz.WriteStartObject(writer, graph)
        ContractResolver.AddLiberalTypeAttributes(graph.GetType(), writer)
        serz.WriteObjectContent(writer, graph)
        serz.WriteEndObject(writer)
    End Sub

    ''' <summary>
    ''' Uses T directly and ignores any type attributes on the element.
    ''' </summary>
    Public Function ReadObject(Of T)(reader As XmlReader) As T
        Dim serz = New DataContractSerializer(GetType(T), _name, _nameSpace, _knownTypes)
        Return serz.ReadObject(reader)
    End Function

    ''' <summary>
    ''' A type found in the element's attributes overrides the type passed in, and the ByRef
    ''' argument returns the type actually used. The caller's type is only the fallback for untyped
    ''' elements.
    ''' </summary>
    Public Function ReadObject(reader As XmlReader, ByRef type As Type) As Object
        If ContractResolver.IsATypedNode(reader) Then
            type = ContractResolver.ResolveCurrentNode(reader)
        Else
            If type Is Nothing Then
                Throw New TypeSerializerException(
                    String.Format("No type for deserialization provided and type is not set in xml. NodeName: {0}, Value: {1}",
                    reader.Name, reader.Value))
            End If
        End If

        Dim serz As DataContractSerializer = New DataContractSerializer(type, _name, _nameSpace, _knownTypes)
        Return serz.ReadObject(reader)
    End Function
End Class
End Namespace
