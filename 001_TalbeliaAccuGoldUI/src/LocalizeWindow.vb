Imports System.Windows

Namespace Properties
    ''' <summary>
    ''' Attached property that gives a window its localized title from a resource text.
    ''' </summary>
    Public NotInheritable Class LocalizeWindow

        ''' <summary>
        ''' An attached string property with no default value. Each change runs OnResourceChanged,
        ''' and that handler is the only place where the value reaches a title.
        ''' </summary>
        Public Shared ReadOnly ResourceProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("Resource", GetType(String), GetType(LocalizeWindow),
                                                New PropertyMetadata(Nothing, AddressOf OnResourceChanged))

        Public Shared Function GetResource(element As DependencyObject) As String
            Return CStr(element.GetValue(ResourceProperty))
        End Function

        Public Shared Sub SetResource(element As DependencyObject, value As String)
            element.SetValue(ResourceProperty, value)
        End Sub

        ''' <summary>
        ''' Only a Window reacts to the change. On any other element the value is stored but has no
        ''' effect. The string becomes the title exactly as given, so setting Nothing leaves the
        ''' title empty.
        ''' </summary>
        Private Shared Sub OnResourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim window = TryCast(d, Window)
            If window IsNot Nothing Then
                window.Title = CStr(e.NewValue)
            End If
        End Sub
    End Class
End Namespace
