' Read-only list of settings entries that wraps, rather than copies, the given list.
Imports System.Collections.ObjectModel

Namespace ViewModels.Device.Settings
Public Class ReadOnlySettingsCollection
    Inherits ReadOnlyCollection(Of SettingsEntryBase)

    Public Sub New(list As IList(Of SettingsEntryBase))
        MyBase.New(list)
    End Sub

    Friend Sub New(list As IEnumerable(Of SettingsEntryBase))
        ' The sequence must already be an IList; CType casts, so other sequences throw
        ' InvalidCastException.
        MyBase.New(CType(list, IList(Of SettingsEntryBase)))
    End Sub

End Class
End Namespace
