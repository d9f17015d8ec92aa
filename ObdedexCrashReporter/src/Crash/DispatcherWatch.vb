Imports System.Runtime.CompilerServices
Imports System.Windows.Threading

Namespace Crash
    ''' <summary>
    ''' The WPF part: exceptions on the dispatcher of the application go to the crash handler too.
    ''' </summary>
    Friend NotInheritable Class DispatcherWatch
        Private Sub New()
        End Sub

        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Shared Sub Attach(application As Object)
            AddHandler DirectCast(application, System.Windows.Application).DispatcherUnhandledException, AddressOf OnDispatcherUnhandledException
        End Sub

        Private Shared Sub OnDispatcherUnhandledException(sender As Object, e As DispatcherUnhandledExceptionEventArgs)
            CrashHandler.HandleException(e.Exception)
        End Sub
    End Class
End Namespace
