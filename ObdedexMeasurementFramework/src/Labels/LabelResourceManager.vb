Imports System.Globalization
Imports System.Reflection
Imports System.Resources

''' <summary>
''' Looks label keys up in the resources of the type it is given: a designer class's own
''' ResourceManager, or else the "Labels" resources of the type's namespace in its assembly.
''' Short labels come from "LabelsShort" and long labels from "LabelsMatrix" beside them; a key
''' missing there falls back to the normal label, and a key missing everywhere shows as itself.
''' </summary>
Public Class LabelResourceManager
    Inherits LabelResourceManagerBase

    ''' <summary>
    ''' Culture of every lookup of every manager; Nothing means the current UI culture.
    ''' </summary>
    Public Shared Property Culture As CultureInfo

    Private ReadOnly _labels As ResourceManager
    Private ReadOnly _labelsShort As ResourceManager
    Private ReadOnly _labelsLong As ResourceManager

    Public Sub New(resourceType As Type)
        Dim designerManager = resourceType.GetProperty("ResourceManager", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        If designerManager IsNot Nothing AndAlso GetType(ResourceManager).IsAssignableFrom(designerManager.PropertyType) Then
            _labels = CType(designerManager.GetValue(Nothing), ResourceManager)
        Else
            Dim baseName = resourceType.Namespace & ".Labels"
            _labels = New ResourceManager(baseName, resourceType.Assembly)
            _labelsShort = New ResourceManager(baseName & "Short", resourceType.Assembly)
            _labelsLong = New ResourceManager(baseName & "Matrix", resourceType.Assembly)
        End If
    End Sub

    Protected Friend Overrides Function GetLabel(identifier As String) As String
        Return If(Lookup(_labels, identifier), identifier)
    End Function

    Protected Friend Overrides Function GetLabelShort(identifier As String) As String
        Return If(Lookup(_labelsShort, identifier), GetLabel(identifier))
    End Function

    Protected Friend Overrides Function GetLabelLong(identifier As String) As String
        Return If(Lookup(_labelsLong, identifier), GetLabel(identifier))
    End Function

    ''' <summary>
    ''' Resource sets found not to exist; they are not asked again.
    ''' </summary>
    Private ReadOnly _missing As New HashSet(Of ResourceManager)

    Private Function Lookup(manager As ResourceManager, identifier As String) As String
        If manager Is Nothing OrElse identifier Is Nothing Then Return Nothing
        SyncLock _missing
            If _missing.Contains(manager) Then Return Nothing
        End SyncLock
        Try
            Return manager.GetString(identifier, Culture)
        Catch ex As MissingManifestResourceException
            SyncLock _missing
                _missing.Add(manager)
            End SyncLock
            Return Nothing
        End Try
    End Function

End Class
