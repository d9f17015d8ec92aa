Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml
Imports Obdedex.BuildingBlocks.Serializator
Imports Obdedex.BuildingBlocks.Serializator.Serializator
Imports Xunit

''' <summary>
''' Uses the same namespace as the serializer's root element below.
''' </summary>
<DataContract(Namespace:="http://ns.test/")>
Public Class PreviewWave
    <DataMember> Public Property Name As String
    <DataMember> Public Property Samples As Double()
End Class

Public Class TypeSerializerTests
    ''' <summary>
    ''' Name of this test assembly. AsWrittenBefore replaces it, and it is also the target of the
    ''' assembly rename.
    ''' </summary>
    Private Shared ReadOnly AssemblyName As String = GetType(PreviewWave).Assembly.GetName().Name

    ''' <summary>
    ''' Serializes under the root element "Wave". The Using block closes the writer, which flushes
    ''' it before the text is read.
    ''' </summary>
    Private Shared Function Write(graph As Object) As String
        Dim text As New StringBuilder()
        Using writer = XmlWriter.Create(text)
            Call New TypeSerializer("Wave", "http://ns.test/").WriteObject(writer, graph)
        End Using
        Return text.ToString()
    End Function

    Private Shared Function Read(xml As String) As Object
        Using reader = XmlReader.Create(New StringReader(xml))
            ' Moves past any declaration to the root element, where ReadObject starts.
            reader.MoveToContent()
            Return New TypeSerializer("Wave", "http://ns.test/").ReadObject(reader, Nothing)
        End Using
    End Function

    ''' <summary>
    ''' Makes the file an older version of the program wrote: other type name, assembly and version.
    ''' </summary>
    Private Shared Function AsWrittenBefore(xml As String, oldTypeName As String) As String
        Return xml.Replace(GetType(PreviewWave).FullName, oldTypeName).
            Replace("""" & AssemblyName & """", """OldDevices""").
            Replace("""" & GetType(PreviewWave).Assembly.GetName().Version.ToString() & """", """0.9.1.0""")
    End Function

    <Fact>
    Public Sub ObjectWhoseTypeAndAssemblyWereRenamedIsReadAsTheCurrentType()
        ' The mappings are registered on ContractResolver itself, not on an instance, so they stay
        ' for the rest of the run; each test uses its own old type name.
        ContractResolver.AddChangedAssemblyName("OldDevices", AssemblyName)
        ContractResolver.AddChangedTypeNamespace("Old.Devices.Nugget.PreviewWave", GetType(PreviewWave).FullName)
        Dim xml = AsWrittenBefore(Write(New PreviewWave With {.Name = "kV", .Samples = {1.5, 2.5}}), "Old.Devices.Nugget.PreviewWave")
        ' Confirms the written text really names the old type before it is read.
        Assert.Contains("Old.Devices.Nugget.PreviewWave", xml)

        Dim wave = Assert.IsType(Of PreviewWave)(Read(xml))

        Assert.Equal("kV", wave.Name)
        Assert.Equal({1.5, 2.5}, wave.Samples)
    End Sub

    <Fact>
    Public Sub GenericListOfARenamedTypeIsReadAsTheCurrentType()
        ContractResolver.AddChangedAssemblyName("OldDevices", AssemblyName)
        ContractResolver.AddChangedTypeNamespace("Old.Devices.Klondike.PreviewWave", GetType(PreviewWave).FullName)
        Dim waves As New List(Of PreviewWave) From {New PreviewWave With {.Name = "a"}, New PreviewWave With {.Name = "b"}}
        ' In a generic list, the old type name sits inside the generic argument, which the mapping
        ' must also resolve.
        Dim xml = AsWrittenBefore(Write(waves), "Old.Devices.Klondike.PreviewWave")

        Dim result = Assert.IsType(Of List(Of PreviewWave))(Read(xml))

        Assert.Equal({"a", "b"}, result.Select(Function(w) w.Name))
    End Sub

    <Fact>
    Public Sub UnknownTypeOrAMissingTypeFails()
        Dim unknown = AsWrittenBefore(Write(New PreviewWave()), "Nowhere.PreviewWave")
        ' An old type name with no mapping throws ContractResolverException.
        Assert.Throws(Of ContractResolverException)(Function() Read(unknown))
        ' A root element with no object data fails with some exception.
        Assert.ThrowsAny(Of Exception)(Function() Read("<Wave xmlns=""http://ns.test/"" />"))
    End Sub
End Class
