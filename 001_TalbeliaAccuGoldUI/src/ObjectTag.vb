Imports System.Windows

''' <summary>
''' An attached Tag usable on any DependencyObject, not only on FrameworkElement, and separate
''' from the built-in Tag.
''' </summary>
Public NotInheritable Class ObjectTag
    ''' <summary>
    ''' Only shared members; no instances.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Gets the Tag property of a dependency object.
    ''' </summary>
    ''' <param name="dependencyObject">The object to set the property on.</param>
    ''' <returns>The current tag.</returns>
    Public Shared Function GetTag(dependencyObject As DependencyObject) As Object
        ' Nothing is rejected instead of failing inside GetValue.
        If dependencyObject Is Nothing Then
            Throw New ArgumentNullException("dependencyObject")
        End If

        Return dependencyObject.GetValue(TagProperty)
    End Function

    ''' <summary>
    ''' Sets the Tag property of a dependency object.
    ''' </summary>
    ''' <param name="dependencyObject">The object to set the property on.</param>
    ''' <param name="value">The new tag.</param>
    Public Shared Sub SetTag(dependencyObject As DependencyObject, value As Object)
        ' Nothing is rejected instead of failing inside SetValue.
        If dependencyObject Is Nothing Then
            Throw New ArgumentNullException("dependencyObject")
        End If

        dependencyObject.SetValue(TagProperty, value)
    End Sub

    ''' <summary>
    ''' Defines the Tag property.
    ''' </summary>
    Public Shared ReadOnly TagProperty As DependencyProperty = DependencyProperty.RegisterAttached("Tag", GetType(Object), GetType(ObjectTag), New FrameworkPropertyMetadata(Nothing))
End Class
