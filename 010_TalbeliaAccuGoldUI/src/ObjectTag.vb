' Adds an attached property named Tag of type Object, so any dependency object can carry an
' arbitrary value. The shared GetTag and SetTag accessors read and write it and reject a null
' target.
Imports System.Windows

Public NotInheritable Class ObjectTag
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The default is Nothing, which is what GetTag returns for an object whose Tag was never set.
    ''' </summary>
    Public Shared ReadOnly TagProperty As DependencyProperty = DependencyProperty.RegisterAttached("Tag", GetType(Object), GetType(ObjectTag), New FrameworkPropertyMetadata(Nothing))

    ''' <summary>
    ''' Gets the object stored in the attached Tag property.
    ''' </summary>
    ''' <param name="dependencyObject"></param>
    ''' <returns></returns>
    Public Shared Function GetTag(dependencyObject As DependencyObject) As Object
        If dependencyObject Is Nothing Then
            Throw New ArgumentNullException(NameOf(dependencyObject))
        Else
            Return dependencyObject.GetValue(TagProperty)
        End If
    End Function

    Public Shared Sub SetTag(dependencyObject As DependencyObject, value As Object)
        If dependencyObject Is Nothing Then
            Throw New ArgumentNullException(NameOf(dependencyObject))
        Else
            dependencyObject.SetValue(TagProperty, value)
        End If
    End Sub

End Class
