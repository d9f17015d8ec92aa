' Keeps loaded assemblies, keyed by simple name plus culture. Both constructors and both Reload
' overloads fill the collection through AddAll, so each call replaces the whole contents.
Imports System.Collections.Generic

Public Class AssembliesByName
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Reflection.Assembly)

    Public Sub New(ByVal assembly As IEnumerable(Of Reflection.Assembly))
        AddAll(assembly)
    End Sub

    Private Sub AddAll(ByVal assembly As IEnumerable(Of Reflection.Assembly))
        ' Clearing first makes Reload replace the contents rather than merge; two assemblies
        ' giving the same key make Add throw.
        Me.Clear()
        For Each i As Reflection.Assembly In assembly
            Me.Add(i)
        Next i
    End Sub

    Public Sub New()
        Call Me.AddAll(AppDomain.CurrentDomain.GetAssemblies())
    End Sub

    Public Sub Reload(ByVal assembly As IEnumerable(Of Reflection.Assembly))
        Call Me.AddAll(assembly)
    End Sub

    Public Sub Reload()
        Call Me.AddAll(AppDomain.CurrentDomain.GetAssemblies())
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal i As Reflection.Assembly) As String
        Dim key As String = i.GetName.Name
        Dim cult As String = i.GetName.CultureName
        ' A neutral-culture assembly keeps the bare name, e.g. "Foo", while culture "de-DE" gives
        ' "Foo_de-DE".
        If Not String.IsNullOrEmpty(cult) Then
            key &= "_" & cult
        End If
        Return key
    End Function
End Class
