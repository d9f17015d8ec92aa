' Defines the entry types of the profile tree. An abstract base holds the id, order, label and a
' parent link. Folders own child lists, categories behave exactly as folders, and profile leaves
' carry a profile string and metadata. Folders set each child's Parent when adding it, and
' GetBreadcrumb relies on that link to walk upward. IsEqualToOrContainsEntry walks downward to
' find a profile by Id.
Imports System.Collections.ObjectModel

''' <summary>
''' Adds nothing to a folder and differs only by type, so a type check can tell categories apart.
''' </summary>
Public Class ProfileTreeCategoryEntry
    Inherits ProfileTreeFolderEntry
    Public Sub New(id As String, label As String, order As Integer)
        MyBase.New(id, label, order)
    End Sub
End Class

Public Class ProfileTreeFolderEntry
    Inherits ProfileTreeEntryBase

    Private ReadOnly _entries As New List(Of ProfileTreeEntryBase)
    Public ReadOnly Property Entries As ReadOnlyCollection(Of ProfileTreeEntryBase)
        Get
            ' Returns a fresh read-only wrapper on each call, and that wrapper also reflects
            ' children added later.
            Return _entries.AsReadOnly()
        End Get
    End Property

    Public Sub New(id As String, label As String, order As Integer)
        ' Parameter order differs from the base constructor: label and order are swapped when
        ' passed on.
        MyBase.New(id, order, label)
    End Sub

    Public Sub AddChildren(entry As ProfileTreeEntryBase)
        ' Parent is overwritten on each add, so an entry added to two folders reports the last
        ' one.
        entry.Parent = Me
        _entries.Add(entry)
    End Sub

    Public Sub AddChildren(entries As IList(Of ProfileTreeEntryBase))
        ' Delegates to the single-entry overload so that each child gets its Parent set.
        entries.ToList().ForEach(AddressOf AddChildren)
    End Sub

    Public Overrides Function IsEqualToOrContainsEntry(profile As ProfileTreeProfileEntry) As Boolean
        ' Searches all descendants recursively, then compares this folder's own Id. A folder whose
        ' Id equals the profile's Id therefore also counts as a match.
        Return _entries.Any(Function(x) x.IsEqualToOrContainsEntry(profile)) OrElse Id = profile.Id
    End Function
End Class

Public Class ProfileTreeProfileEntry
    Inherits ProfileTreeEntryBase
    Private ReadOnly _labelLong As String
    Private ReadOnly _profile As String
    Private ReadOnly _metaData As Dictionary(Of String, (label As String, value As String))

    Public ReadOnly Property LabelLong As String
        Get
            Return _labelLong
        End Get
    End Property

    Public ReadOnly Property Profile As String
        Get
            Return _profile
        End Get
    End Property

    Public ReadOnly Property MetaData As ReadOnlyDictionary(Of String, (label As String, value As String))
        Get
            ' Wraps the stored dictionary without copying it, so the view shows the same instance
            ' the converter built.
            Return New ReadOnlyDictionary(Of String, (label As String, value As String))(_metaData)
        End Get
    End Property

    Public Sub New(id As String, order As Integer, label As String, labelLong As String, profile As String, metaData As Dictionary(Of String, (label As String, value As String)))
        MyBase.New(id, order, label)
        _labelLong = labelLong
        _profile = profile
        _metaData = metaData
    End Sub

    Public Overrides Function IsEqualToOrContainsEntry(profile As ProfileTreeProfileEntry) As Boolean
        Return Id = profile.Id
    End Function
End Class


Public MustInherit Class ProfileTreeEntryBase
    Public MustOverride Function IsEqualToOrContainsEntry(profile As ProfileTreeProfileEntry) As Boolean
    Private ReadOnly _id As String
    Public ReadOnly Property Id As String
        Get
            Return _id
        End Get
    End Property

    Private ReadOnly _order As Integer
    Public ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property

    Private _parent As ProfileTreeFolderEntry
    Public Property Parent As ProfileTreeFolderEntry
        Get
            Return _parent
        End Get
        Set
            _parent = value
        End Set
    End Property

    Public ReadOnly Property Label As String

    Protected Sub New(id As String, order As Integer, label As String)
        _id = id
        _order = order
        _Label = label
    End Sub

    Public Function GetBreadcrumb() As String
        Dim breadcrumb = String.Empty

        If Parent IsNot Nothing Then
            ' Recurses up through the parents. For example, profile P in folder A inside root R
            ' yields "R > A > P".
            breadcrumb = Parent.GetBreadcrumb & " > "
        End If

        Return breadcrumb & Label
    End Function
End Class
