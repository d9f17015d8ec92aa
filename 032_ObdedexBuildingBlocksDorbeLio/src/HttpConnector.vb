Imports System.Globalization
Imports System.Net
Imports System.Xml.Linq

''' <summary>
''' Asks the update server over HTTP. The address comes from the setting UpdateServerAddress
''' unless one is given. GET {address} answers whether the server is there; GET {address}versions
''' answers &lt;Versions&gt;&lt;Document Id Version FileName Description /&gt;...&lt;/Versions&gt;.
''' </summary>
Public Class HttpConnector
    Inherits Connector

    Private Const TimeoutMilliseconds As Integer = 10000
    Private ReadOnly _address As Uri

    Public Sub New()
        Me.New(New Uri(My.Settings.UpdateServerAddress))
    End Sub

    Public Sub New(address As Uri)
        If address Is Nothing Then Throw New ArgumentNullException(NameOf(address))
        _address = address
    End Sub

    Public ReadOnly Property Address As Uri
        Get
            Return _address
        End Get
    End Property

    Private Function CreateRequest(relative As String) As HttpWebRequest
        Dim request = CType(WebRequest.Create(New Uri(_address, relative)), HttpWebRequest)
        request.Method = "GET"
        request.Timeout = TimeoutMilliseconds
        Return request
    End Function

    Public Overrides Function GetVersions() As IDictionary(Of String, VersionInfo)
        Dim document As XDocument
        Using response = CreateRequest("versions").GetResponse()
            Using stream = response.GetResponseStream()
                document = XDocument.Load(stream)
            End Using
        End Using
        Dim versions As New Dictionary(Of String, VersionInfo)
        For Each element In document.Root.Elements("Document")
            versions(element.Attribute("Id").Value) = New VersionInfo() With {
                .Version = Version.Parse(element.Attribute("Version").Value),
                .FileName = CStr(element.Attribute("FileName")),
                .Description = CStr(element.Attribute("Description"))}
        Next
        Return versions
    End Function

    ''' <summary>
    ''' Online when the server answers, ServerError when it answers with an error status, Offline
    ''' when it cannot be reached.
    ''' </summary>
    Public Overrides Function IsOnline() As OnlineStates
        Try
            Using CreateRequest(String.Empty).GetResponse()
                Return OnlineStates.Online
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            ex.Response.Dispose()
            Return OnlineStates.ServerError
        Catch ex As WebException
            Return OnlineStates.Offline
        End Try
    End Function
End Class
