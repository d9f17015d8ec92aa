' Supplies the sleep dependency by blocking the calling thread with Thread.Sleep. It comes with a
' factory that returns a new sleeper on every Create call.
Imports System.Threading
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace YukonAdapters

    Public Class ThreadSleeper : Implements ICanSleep
        ''' <summary>
        ''' Both overloads block the current thread for the given duration. Thread.Sleep rejects
        ''' negative values other than the infinite timeout.
        ''' </summary>
        Public Sub Sleep(milliseconds As Integer) Implements ICanSleep.Sleep
            Thread.Sleep(milliseconds)
        End Sub

        Public Sub Sleep(time As TimeSpan) Implements ICanSleep.Sleep
            Thread.Sleep(time)
        End Sub
    End Class

    Public Class ThreadSleeperFactory
        Implements IAmADependencyFactory(Of ICanSleep)

        Public Function Create() As ICanSleep Implements IAmADependencyFactory(Of ICanSleep).Create
            Return New ThreadSleeper()
        End Function

        ''' <summary>
        ''' Reports ICanSleep as the interface this factory produces. The non-generic Create below
        ''' delegates to the typed one.
        ''' </summary>
        Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
            Return GetType(ICanSleep)
        End Function

        Private Function IAmADependencyFactory_Create() As Object Implements IAmADependencyFactory.Create
            Return Create()
        End Function
    End Class

End Namespace
