' Registry key abstraction that lets callers work without the real registry; it is disposable, so
' callers release opened keys with Using.
Namespace Contract
    Friend Interface IWrapARegistryKey
        Inherits IDisposable
        Function GetValue(name As String, defaultValue As Boolean?) As Boolean?
        Sub SetValue(keyName As String, value As Boolean?)
        Sub DeleteValue(keyName As String)
        Function GetSubKeyNames() As IEnumerable(Of String)
        ''' <summary>
        ''' RegistryKeyWrapper returns Nothing for a missing subkey, so callers check before use.
        ''' </summary>
        Function OpenSubKey(subKeyName As String) As IWrapARegistryKey
        Function GetValue(Of T)(keyName As String) As T
        Function GetValue(Of T)(keyName As String, defaultValue As T) As T
    End Interface
End Namespace
