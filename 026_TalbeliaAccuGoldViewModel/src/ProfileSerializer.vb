Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Serialization
Imports Obdedex.MeasurementFramework.Profiles

''' <summary>
''' Saves and loads the viewing profile collection as DataContract XML. The default file is
''' Profiles.xml under ApplicationData\Talbelia\Accu-Gold\Profiles. Opening and closing streams is
''' overridable.
''' </summary>
Public Class ProfileSerializer

    Public Const VendorName = "Talbelia"
    Public Const ApplicationName = "Accu-Gold"
    Public Const ProfileFolderName = "Profiles"
    Public Const ProfileFileName = "Profiles.xml"

    ''' <summary>
    ''' Serializes the viewingProfiles.
    ''' </summary>
    ''' <param name="profiles">The tiles.</param>
    Public Sub Serialize(ByVal profiles As ViewingProfileCollection)
        Serialize(profiles, GetAppDataPath())
    End Sub

    ''' <summary>
    ''' Serializes the viewingProfiles.
    ''' </summary>
    ''' <param name="profiles">The tiles.</param>
    Public Sub Serialize(ByVal profiles As ViewingProfileCollection, ByVal fileName As String)
        Dim s As Stream = CreateOutputStream(fileName)
        Try
            Serialize(s, profiles)
            s.Flush()
        Finally
            CloseStream(s)
        End Try
    End Sub

    Protected Overridable Function CreateOutputStream(ByVal fileName As String) As Stream
        ' FileMode.Create truncates an existing file, so the whole collection is rewritten on
        ' every save.
        Return New FileStream(fileName, FileMode.Create)
    End Function

    Protected Overridable Sub CloseStream(ByVal stream As Stream)
        stream.Close()
    End Sub

    Private Shared Sub Serialize(ByVal s As Stream, ByVal profiles As ViewingProfileCollection)
        ' The output is indented, and repeated namespace declarations are left out.
        Dim settings As XmlWriterSettings = New XmlWriterSettings With {.Indent = True, .NamespaceHandling = NamespaceHandling.OmitDuplicates}

        Dim writer As XmlDictionaryWriter = XmlDictionaryWriter.CreateDictionaryWriter(XmlTextWriter.Create(s, settings))
        Dim ser As DataContractSerializer = New DataContractSerializer(GetType(ViewingProfileCollection))
        ser.WriteObject(writer, profiles)
        ' CloseOutput defaults to False, so this leaves the stream open for the caller to
        ' flush and close.
        writer.Close()
    End Sub

    ''' <summary>
    ''' Deserializes the specified viewingProfiles from File if possible.
    ''' </summary>
    ''' <returns>An instance of a viewingProfiles</returns>
    Public Function Deserialize() As ViewingProfileCollection
        Return Deserialize(GetAppDataPath())
    End Function

    ''' <summary>
    ''' Deserializes the specified viewingProfile from File if possible.
    ''' </summary>
    ''' <returns>An instance of a viewingProfile</returns>
    Public Overridable Function Deserialize(ByVal fileName As String) As ViewingProfileCollection
        ' Only IOException is caught. A missing or locked file yields an empty collection, but
        ' malformed XML still throws.
        Try
            ' Find the Profile 
            Dim s As Stream = CreateInputStream(fileName)
            Try
                Return Deserialize(s)
            Finally
                CloseStream(s)
            End Try
        Catch ex As IOException
            Return New ViewingProfileCollection
        End Try
    End Function

    Protected Overridable Function CreateInputStream(ByVal fileName As String) As Stream
        ' FileShare.ReadWrite allows opening the file while another handle has it open for
        ' writing.
        Return New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
    End Function

    Private Shared Function Deserialize(ByVal stream As Stream) As ViewingProfileCollection

        ' Read Xml
        Dim reader As XmlDictionaryReader = XmlDictionaryReader.CreateTextReader(stream, New XmlDictionaryReaderQuotas())

        ' Create Types
        Dim serTypes As Type() = New Type() {GetType(Obdedex.MeasurementFramework.Types.ItemTypeCategory)}

        ' Deserialize 
        Dim des As DataContractSerializer = New DataContractSerializer(GetType(ViewingProfileCollection), serTypes)
        ' ItemTypeCategory is registered as a known type so instances of it inside the
        ' collection can be read.
        Dim profile As ViewingProfileCollection = DirectCast(des.ReadObject(reader), ViewingProfileCollection)
        reader.Close()
        Return profile
    End Function

    Public Overridable Function GetAppDataPath() As String

        Dim appDataPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ProfileSerializer.VendorName, ProfileSerializer.ApplicationName, ProfileFolderName)

        ' The folder is created on demand, so a first save can write there. The file itself
        ' may still be absent.
        If Not Directory.Exists(appDataPath) Then
            Directory.CreateDirectory(appDataPath)
        End If

        appDataPath = Path.Combine(appDataPath, ProfileFileName)

        Return appDataPath
    End Function

End Class
