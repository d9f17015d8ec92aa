' Declares contracts shared across the protocol layer: a TCP client abstraction that a registered
' factory can supply, progress and cancel hooks, a sleeper, and dependency factories that
' YukonDependencyFactory stores by type.
Imports System.IO

#Region "Dependencies"

Public Interface ISpeakTcp

    ''' <summary>
    ''' Follows the begin/end asynchronous pattern: pass the IAsyncResult from BeginConnect to
    ''' EndConnect to finish connecting.
    ''' </summary>
    Function BeginConnect(host As String, port As Integer, requestCallback As System.AsyncCallback, tcpClient As ISpeakTcp) As IAsyncResult

    Sub EndConnect(connectRequest As System.IAsyncResult)

    Function GetStream() As System.IO.Stream

    Property ReceiveTimeout As Integer

    Property SendTimeout As Integer

    Sub Close()

    ReadOnly Property Connected As Boolean

End Interface

#End Region

#Region "Generic Interfaces"

Public Interface IReportProgress

    Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs)

End Interface


Public Interface ICanBeCanceled

    Sub Cancel()

End Interface

Public Interface ICanSleep

    Sub Sleep(milliseconds As Integer)

    Sub Sleep(time As TimeSpan)

End Interface

#End Region


#Region "Specific Interfaces"

Public Interface IAmADependencyFactory

    Function Create() As Object

    Function GetGenericType() As System.Type

End Interface

Public Interface IAmADependencyFactory(Of T)
    Inherits IAmADependencyFactory

    ''' <summary>
    ''' Shadows the untyped Create so callers get T directly, while GetGenericType supplies the
    ''' registry key.
    ''' </summary>
    Shadows Function Create() As T


End Interface
#End Region
