Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization

''' <summary>
''' A factory to create the dependency object.
''' </summary>
Public NotInheritable Class DependencyFactory
   ''' <summary>
   ''' Shared registry keyed by created type, with no locking around registration or lookup.
   ''' </summary>
   Private Shared ReadOnly _factories As New Dictionary(Of Type, IAmADependencyFactory)

   <ExcludeFromCodeCoverage>
   Private Sub New()
   End Sub

   ''' <summary>
   ''' Creates the tcp client object.
   ''' </summary>
   ''' <returns>The tcp client.</returns>
   Public Shared Function CreateTcpClient() As ISpeakTcp
      Return GetDependency(Of ISpeakTcp)()
   End Function

   ''' <summary>
   ''' Resets this factory and delete all factories.
   ''' </summary>
   Public Shared Sub Reset()
      ' Clears every registration, including the ISpeakTcp factory that CreateTcpClient needs.
      _factories.Clear()
   End Sub

   ''' <summary>
   ''' Registers the specified factory.
   ''' </summary>
   ''' <param name="factory">The factory.</param>
   ''' <exception cref="System.ArgumentNullException">factory</exception>
   Public Shared Sub Register(factory As IAmADependencyFactory)
      If factory Is Nothing Then Throw New ArgumentNullException(NameOf(factory))
      ' Registering a second factory for the same type throws ArgumentException; call Reset first
      ' to replace it.
      _factories.Add(factory.GetGenericType, factory)
   End Sub

   ''' <summary>
   ''' Gets the dependency of the specified generic type.
   ''' </summary>
   ''' <typeparam name="T">Type of dependency to retrieve.</typeparam>
   ''' <returns>Dependency object of specified type.</returns>
   Public Shared Function GetDependency(Of T)() As T
      ' An unregistered type throws InvalidOperationException rather than KeyNotFoundException.
      If Not _factories.ContainsKey(GetType(T)) Then Throw New InvalidOperationException(String.Format(CultureInfo.InvariantCulture, "The Dependency Factory for the type {0} is not initialized.", GetType(T)))
      ' Create returns Object, converted to T at run time.
      Return _factories(GetType(T)).Create()
   End Function

End Class
