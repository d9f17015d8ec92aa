' Keeps one shared registry mapping each type to a factory that builds it, so code asks for an
' ISpeakTcp or other dependency instead of constructing it; Register must come before
' GetDependency, and Reset clears every entry.
Imports System.Globalization

Public NotInheritable Class YukonDependencyFactory

    Private Shared ReadOnly _factories As New Dictionary(Of System.Type, IAmADependencyFactory)

    <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Private Sub New()
    End Sub


    Public Shared Function CreateTcpClient() As YukonProtocol.Contracts.ISpeakTcp
        Return GetDependency(Of YukonProtocol.Contracts.ISpeakTcp)()
    End Function


    Public Shared Sub Reset()
        _factories.Clear()
    End Sub

    Public Shared Sub Register(factory As IAmADependencyFactory)
        If factory Is Nothing Then Throw New ArgumentNullException("factory")

        ' Dictionary.Add throws ArgumentException if the type is already registered, so call Reset
        ' before replacing a factory.
        _factories.Add(factory.GetGenericType(), factory)
    End Sub

    Public Shared Function GetDependency(Of T)() As T
        If Not _factories.ContainsKey(GetType(T)) Then Throw New InvalidOperationException(String.Format(CultureInfo.InvariantCulture, "The Dependency Factory for the type {0} is not initialized.", GetType(T)))

        ' Create runs on every call, so whether callers share one instance depends on the
        ' registered factory.
        Return CType(_factories(GetType(T)).Create, T)
    End Function

End Class
