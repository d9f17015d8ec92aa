' Stand-in for the DorbeLio update server: on 127.0.0.1 only, GET / answers that the server is
' there, GET /versions answers <Versions><Document Id Version FileName Description/>...</Versions>.
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Public Class UpdateServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _versions As IDictionary(Of String, Version)

    ''' <summary>
    ''' The address to give the connector: http://127.0.0.1:port/dorbelio/
    ''' </summary>
    Public ReadOnly Property Address As Uri

    Public Sub New(port As Integer, versions As IDictionary(Of String, Version))
        _versions = versions
        Address = New Uri($"http://127.0.0.1:{port}/dorbelio/")
        _listener.Prefixes.Add(Address.ToString())
    End Sub

    Public Sub Start()
        _listener.Start()
        _listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    Private Sub OnRequest(result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = _listener.EndGetContext(result)
            _listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
            Return
        End Try
        Dim path = context.Request.Url.AbsolutePath.TrimEnd("/"c)
        Dim body As String
        If path.EndsWith("/versions", StringComparison.Ordinal) Then
            body = New XElement("Versions", From v In _versions Select New XElement("Document",
                New XAttribute("Id", v.Key), New XAttribute("Version", v.Value.ToString()),
                New XAttribute("FileName", $"Setup-{v.Value}.exe"), New XAttribute("Description", $"Version {v.Value}"))).ToString()
        ElseIf path = Address.AbsolutePath.TrimEnd("/"c) Then
            body = "DorbeLio"
        Else
            context.Response.StatusCode = 404
            body = "Not found"
        End If
        Dim bytes = Encoding.UTF8.GetBytes(body)
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
