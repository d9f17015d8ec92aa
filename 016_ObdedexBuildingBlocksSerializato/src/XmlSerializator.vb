''' <summary>
''' Converts between XML and an XmlElementDictionary of named values, handing each value to a
''' Serializator.TypeSerializer built from the element name, the stored namespace and the known
''' types. WriteXml emits one element per dictionary entry. ReadXml walks sibling nodes until an end
''' element or end of file and stores each non-empty element under its local name. An optional
''' XmlElementTypeDictionary supplies the type expected for a given element name.
''' </summary>
Public Class XmlSerializator
    Private _namespace As String
    ''' <summary>
    ''' Shared by every TypeSerializer this instance creates, for both reading and writing.
    ''' </summary>
    Private _knownTypes As IEnumerable(Of Type)

    Public Sub New(ByVal [namespace] As String, ByVal knownTypes As IEnumerable(Of Type))
        If ([namespace] Is Nothing) Then
            Throw New ArgumentNullException("namespace")
        End If
        If (knownTypes Is Nothing) Then
            Throw New ArgumentNullException("knownTypes")
        End If

        Me._namespace = [namespace]
        Me._knownTypes = knownTypes
    End Sub

    Public Sub New(ByVal [namespace] As String)
        Me.New([namespace], New List(Of Type)())
    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter, ByVal dictionary As XmlElementDictionary)
        If (dictionary Is Nothing) Then
            Throw New ArgumentNullException("dictionary")
        End If
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        ' Each entry gets a fresh TypeSerializer whose element name is the entry's key.
        For Each kvp In dictionary
            Dim value As Object = kvp.Value
            Dim key As String = kvp.Key

            Dim serializator As New Serializator.TypeSerializer(key, Me._namespace,
                                                                  Me._knownTypes)
            serializator.WriteObject(writer, value)
        Next
    End Sub

    Public Function ReadXml(ByVal reader As System.Xml.XmlReader) As XmlElementDictionary
        Return Me.ReadXml(reader, New XmlElementTypeDictionary())
    End Function

    Public Function ReadXml(ByVal reader As System.Xml.XmlReader, ByVal xmlTypes As XmlElementTypeDictionary) As XmlElementDictionary
        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If
        If (xmlTypes Is Nothing) Then
            Throw New ArgumentNullException("xmlTypes")
        End If

        Dim xmlElements As XmlElementDictionary
        xmlElements = New XmlElementDictionary()

        ' An empty element yields an empty dictionary, and the reader is left where it is.
        If (reader.IsEmptyElement) Then
            Return xmlElements
        End If

        ' Ends only if each pass advances the reader, either through TypeSerializer.ReadObject,
        ' the skip on an empty name, or the Read below.
        Do While ((reader.NodeType <> System.Xml.XmlNodeType.EndElement) And (reader.ReadState <> System.Xml.ReadState.EndOfFile))
            ' Empty child elements are stepped over and never added to the result.
            If Not (reader.IsEmptyElement) Then
                ReadXml(reader.LocalName, reader, xmlElements, xmlTypes)
            Else
                reader.Read()
            End If
        Loop

        Return xmlElements
    End Function

    Private Sub ReadXml(ByVal nodeName As String, ByVal reader As System.Xml.XmlReader, ByVal xmlElements As XmlElementDictionary, ByVal xmlTypes As XmlElementTypeDictionary)
        Dim type As Type = Nothing
        ' Names missing from xmlTypes leave type as Nothing when it is passed to ReadObject.
        If (xmlTypes.ContainsKey(nodeName)) Then
            type = xmlTypes.Item(nodeName)
        End If

        Select Case nodeName
            ' Nodes with no local name are consumed so the calling loop can move on.
            Case ""
                reader.Read()
            Case Else

                Dim serializator As New Serializator.TypeSerializer(nodeName, Me._namespace,
                                                             Me._knownTypes)
                Dim nodeObject As Object
                nodeObject = serializator.ReadObject(reader, type)
                xmlElements.Add(nodeName, nodeObject)
        End Select
    End Sub
End Class
