' Saves and loads a profile collection as XML in a fixed per-user folder. The public Serialize and
' Deserialize take a bare file name and resolve it through GetAppDataPath, which also creates the
' folder. They then pass an open stream to a private overload that does the DataContractSerializer
' work. Loading falls back to an empty collection when the file cannot be opened, so callers need
' no existence check.
Namespace Helpers
''' <summary>
''' Stores a ViewingProfileCollection as indented XML under AppData\Talbelia\Accu-Gold 3\Profiles.
''' </summary>
Public NotInheritable Class ProfileSerializer
    Public Const VendorName As String = "Talbelia"
    Public Const ApplicationName As String = "Accu-Gold 3"
    Public Const ProfileFolderName As String = "Profiles"

    Private Sub New()
    End Sub

    Public Shared Sub Serialize(profiles As Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection, fileName As String)
        Dim path As String = GetAppDataPath(fileName)
        ' FileMode.Create truncates an existing file, so every save replaces the previous content
        ' completely.
        Using fs As New IO.FileStream(path, IO.FileMode.Create)
            ProfileSerializer.Serialize(fs, profiles)
            fs.Flush()
            fs.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Because the folder is created here, both saving and loading leave the Profiles folder on
    ''' disk, while the file itself is neither created nor checked. Example: "default.xml" resolves
    ''' to Talbelia\Accu-Gold 3\Profiles\default.xml under the roaming application data folder.
    ''' </summary>
    Public Shared Function GetAppDataPath(filenName As String) As String
        Dim folderPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), VendorName, ApplicationName, ProfileFolderName)

        If Not IO.Directory.Exists(folderPath) Then
            IO.Directory.CreateDirectory(folderPath)
        End If

        folderPath = IO.Path.Combine(folderPath, filenName)
        Return folderPath
    End Function

    Private Shared Sub Serialize(outputStream As IO.Stream, profiles As Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection)

        Dim xmlSettings As New Xml.XmlWriterSettings() With {.Indent = True, .NamespaceHandling = Xml.NamespaceHandling.OmitDuplicates}
        Using dicWriter As Xml.XmlDictionaryWriter = Xml.XmlDictionaryWriter.CreateDictionaryWriter(Xml.XmlWriter.Create(outputStream, xmlSettings))
            Dim serializer As New Runtime.Serialization.DataContractSerializer(GetType(Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection))

            serializer.WriteObject(dicWriter, profiles)
            dicWriter.Close()
        End Using

    End Sub

    Public Shared Function Deserialize(fileName As String) As Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection
        Dim path As String = GetAppDataPath(fileName)
        Try
            ' Shared read-write access lets the file be read while another handle has it open.
            Using fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Deserialize = ProfileSerializer.Deserialize(fs)
                fs.Close()
            End Using
        Catch ex As IO.IOException
            Deserialize = New Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection
        End Try
    End Function

    Private Shared Function Deserialize(inputStream As IO.Stream) As Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection
        Using xdr As Xml.XmlDictionaryReader = Xml.XmlDictionaryReader.CreateTextReader(inputStream, New Xml.XmlDictionaryReaderQuotas)
            ' ItemTypeCategory is registered as a known type so that instances of it inside the
            ' stored collection can be resolved.
            Dim knownTypes As IEnumerable(Of Type) = {GetType(Obdedex.MeasurementFramework.Types.ItemTypeCategory)}
            Dim serializer As New Runtime.Serialization.DataContractSerializer(GetType(Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection), knownTypes)

            Deserialize = CType(serializer.ReadObject(xdr), Obdedex.MeasurementFramework.Profiles.ViewingProfileCollection)
            xdr.Close()
        End Using
    End Function
End Class
End Namespace
