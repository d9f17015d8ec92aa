Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Klondike
Public Class ThreadSleeperFactory
    Implements IAmADependencyFactory(Of ICanSleep)
    'This is to prevent potentially stroing this as a class variable. Could lead to weird races that'd be hard to debug.
    'make a new one for each use.
    Public Function Create() As ICanSleep Implements IAmADependencyFactory(Of ICanSleep).Create
        Return New ThreadSleeper
    End Function

    ''' <summary>
    ''' Reports the interface this factory produces, so factories can be matched to requested types.
    ''' </summary>
    Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
        Return GetType(ICanSleep)
    End Function

    ''' <summary>
    ''' The untyped Create also returns a fresh instance on every call.
    ''' </summary>
    Private Function CreateObject() As Object Implements IAmADependencyFactory.Create
        Return Create()
    End Function
End Class
End Namespace
