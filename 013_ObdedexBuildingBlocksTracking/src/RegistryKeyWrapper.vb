' Wraps one Microsoft.Win32 RegistryKey behind the base class, which routes value reads and DWord
' writes through the protected overrides here. The wrapper owns its key and disposes it after the
' base cleanup, and each subkey it opens comes back as a new wrapper that owns its own key.
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Microsoft.Win32

Friend Class RegistryKeyWrapper
    Inherits RegistryKeyWrapperBase

    Private ReadOnly _key As RegistryKey

    Public Sub New(key As RegistryKey)
        _key = key
    End Sub

    Protected Overrides Function GetValueInternally(name As String, defaultValue As Object) As Object
        Return _key.GetValue(name, defaultValue)
    End Function

    Protected Overrides Sub SetDWordValue(Of T)(keyName As String, value As T)
        ' The value is stored as a 32-bit DWord whatever T is.
        _key.SetValue(keyName, value, RegistryValueKind.DWord)
    End Sub

    Public Overrides Sub DeleteValue(keyName As String)
        _key.DeleteValue(keyName)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        ' The null-conditional lets a wrapper built around Nothing be disposed without throwing.
        _key?.Dispose()
    End Sub

    Public Overrides Function GetSubKeyNames() As IEnumerable(Of String)
        ' The names come back as a List snapshot taken at call time.
        Return _key.GetSubKeyNames().ToList()
    End Function

    Public Overrides Function OpenSubKey(subKeyName As String) As IWrapARegistryKey
        ' Missing subkeys are turned into Nothing here, as in RegistryWrapper.
        Dim subKey = _key.OpenSubKey(subKeyName)
        If subKey Is Nothing Then Return Nothing
        Return New RegistryKeyWrapper(subKey)
    End Function

    Public Overrides Function GetValue(Of T)(keyName As String) As T
        ' A missing value converts to the default of T, which is Nothing for String, so callers
        ' such as GetApplicationForFileExtensions test for Nothing.
        Return CType(_key.GetValue(keyName), T)
    End Function

    Public Overrides Function GetValue(Of T)(keyName As String, defaultValue As T) As T
        ' The default is passed to RegistryKey.GetValue, so a missing name returns defaultValue
        ' instead of Nothing.
        Return CType(_key.GetValue(keyName, defaultValue), T)
    End Function
End Class
