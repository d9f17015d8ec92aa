''' <summary>
''' Represent a dependency factory that can create new instances of one dependency.
''' </summary>
Public Interface IAmADependencyFactory(Of T)
   Inherits IAmADependencyFactory

   ''' <summary>
   ''' Creates a new instance of one dependency.
   ''' </summary>
   ''' <returns>The dependency object.</returns>
   Shadows Function Create() As T
End Interface

''' <summary>
''' Represent a dependency factory that can create new instances of unknown type.
''' </summary>
Public Interface IAmADependencyFactory

   ''' <summary>
   ''' Creates a new instance of an unknown dependency type.
   ''' </summary>
   ''' <returns>The dependency object.</returns>
   Function Create() As Object

   ''' <summary>
   ''' Provides the type of the created object.
   ''' </summary>
   ''' <returns>The type of the created objects.</returns>
   Function GetGenericType() As Type
End Interface
