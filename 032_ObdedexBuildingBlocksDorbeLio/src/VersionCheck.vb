Imports System.Globalization

''' <summary>
'''     The version check class provides API for easy version checking
''' </summary>
Public Class VersionCheck
    Implements IDisposable

    ''' <summary>
    ''' Gets called when a latest version was receiving by a async request
    ''' </summary>
    Public Event LatestVersionReceived As EventHandler(Of VersionInfoEventArgs)

    ''' <summary>
    ''' Gets called when a exception in a async method occoured
    ''' </summary>
    Public Event UnhandledAsyncException As EventHandler(Of UnhandledExceptionEventArgs)

    ''' <summary>
    ''' OnlineState received
    ''' </summary>
    Public Event OnlineStateResultReceived As EventHandler(Of OnlineStateEventArgs)

    Private ReadOnly _talbeliaId As String

    ''' <summary>
    ''' Nothing and an empty id are both rejected with ArgumentNullException, so _talbeliaId is never
    ''' empty.
    ''' </summary>
    Public Sub New(ByVal talbeliaId As String)
        If String.IsNullOrEmpty(talbeliaId) Then
            Throw New ArgumentNullException("talbeliaId")
        End If

        _talbeliaId = talbeliaId
    End Sub

    ''' <summary>
    ''' TalbeLiaId
    ''' </summary>
    Friend ReadOnly Property TalbeliaId() As String
        Get
            Return _talbeliaId
        End Get
    End Property

    ''' <summary>
    ''' Connector that provides access for the relevant resource were the version information is stored
    ''' </summary>
    Friend Property Connector() As Connector = New HttpConnector()

    Public Property LatestVersionInfo As VersionInfo

    ''' <summary>
    '''     Get's the latest version
    ''' </summary>
    ''' <returns>Version</returns>
    Public Function GetLatestVersion() As Version
        Dim latestInfo = GetLatestVersionInfo()
        Return latestInfo.Version
    End Function

    Private Function GetLatestVersionInfo() As VersionInfo
        ' The version list is fetched from the connector on every call; nothing here caches it.
        Dim versions = Connector.GetVersions()
        Try
            ' LatestVersionInfo is only replaced on a successful lookup; a missing id leaves the
            ' earlier value in place.
            LatestVersionInfo = versions(_talbeliaId)
        Catch ex As KeyNotFoundException
            Throw New DocumentIdNotFoundException(String.Format(CultureInfo.CurrentCulture, "The document id {0} was not found.", _talbeliaId), ex)
        End Try
        Return LatestVersionInfo
    End Function

    ''' <summary>
    '''     Executes GetLatesVersion asyncronously
    ''' </summary>
    Public Sub GetLatestVersionAsync()
        ' The lookup runs on a pool thread and HandleResult runs after it finishes, so the events
        ' are raised off the calling thread.
        Dim latestVersionAsyncTast = Task(Of VersionInfo).Factory.StartNew(AddressOf GetLatestVersionInfoForAsync)
        latestVersionAsyncTast.ContinueWith(AddressOf HandleResult)
    End Sub

    Private Function GetLatestVersionInfoForAsync() As VersionInfo
        Try
            Return GetLatestVersionInfo()
        Catch ex As Exception
            ' A failure raises this event and then still yields a result flagged with
            ' ExceptionOccoured, so LatestVersionReceived fires as well.
            RaiseEvent UnhandledAsyncException(Me, New UnhandledExceptionEventArgs(ex, False))
            Return New VersionInfo() With {
                       .ExceptionOccoured = True,
                       .Exception = ex
                   }
        End Try
    End Function

    Private Sub HandleResult(parent As Task(Of VersionInfo))
        Try
            ' Exceptions thrown by LatestVersionReceived handlers end up here and are reported
            ' through UnhandledAsyncException.
            RaiseEvent LatestVersionReceived(Me, New VersionInfoEventArgs(parent.Result))
        Catch ex As Exception
            RaiseEvent UnhandledAsyncException(Me, New UnhandledExceptionEventArgs(ex, False))
        End Try
    End Sub

    ''' <summary>
    '''     Checks if a newer version is available
    ''' </summary>
    ''' <param name="currentVersion">Version to compare with the latest version</param>
    ''' <returns>True -> a newer version is available</returns>
    Public Function IsNewerVersionAvailable(currentVersion As Version) As Boolean
        'get the latest version if not sch
        If LatestVersionInfo Is Nothing Then
            ' The server is only asked when nothing is stored yet; later calls compare against the
            ' stored info, including one set by an async lookup.
            GetLatestVersion()
        End If

        Return CheckVersion(currentVersion, LatestVersionInfo.Version)
    End Function

    Private Shared Function CheckVersion(currentVersion As Version, latestVersion As Version) As Boolean
        ' Only a strictly greater version counts, so equal versions return False. Unset components
        ' compare lower, so latest 1.2.0 against current 1.2 returns True.
        If latestVersion > currentVersion Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Never throws, because any connector exception is reported as ExceptionOccurred.
    ''' </summary>
    Public Function IsOnline() As OnlineStates
        Try
            'delegate the ispnline call to the connector
            Return Connector.IsOnline()
        Catch ex As Exception
            'to avoid exceptions that u have to handle this exception is catched here
            Return OnlineStates.ExceptionOccurred
        End Try
    End Function

    ''' <summary>
    '''     Executes IsOnline asyncronously
    ''' </summary>
    Public Sub GetOnlineStateAsync()
        ' Same pattern as GetLatestVersionAsync; the state arrives through
        ' OnlineStateResultReceived on a pool thread.
        Dim isOnlineAsyncTast = Task(Of OnlineStates).Factory.StartNew(AddressOf GetOnlineStateForAsync)
        isOnlineAsyncTast.ContinueWith(AddressOf HandleIsOnlineAsynResult)
    End Sub

    Private Function GetOnlineStateForAsync() As OnlineStates
        Try
            Return IsOnline()
        Catch ex As Exception
            RaiseEvent UnhandledAsyncException(Me, New UnhandledExceptionEventArgs(ex, False))
            Return OnlineStates.ExceptionOccurred
        End Try
    End Function

    Private Sub HandleIsOnlineAsynResult(parent As Task(Of OnlineStates))
        Try
            RaiseEvent OnlineStateResultReceived(Me, New OnlineStateEventArgs(parent.Result))
        Catch ex As Exception
            RaiseEvent UnhandledAsyncException(Me, New UnhandledExceptionEventArgs(ex, False))
        End Try
    End Sub

    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Connector.Dispose()
            End If
        End If

        ' Set even when disposing is False, so the connector is disposed at most once.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
