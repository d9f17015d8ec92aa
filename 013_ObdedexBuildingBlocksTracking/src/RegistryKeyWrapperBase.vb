' Serves as the base for registry key wrappers. Derived classes supply raw reads, DWORD writes,
' deletion and subkey access, while this class turns raw values into nullable Booleans and maps
' Nothing to deletion. The constructor is protected, so only subclasses create instances.
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports System.Globalization

Friend MustInherit Class RegistryKeyWrapperBase
    Implements Obdedex.BuildingBlocks.Tracking.Contract.IWrapARegistryKey

    Public MustOverride Sub DeleteValue(ByVal valueKeyName As String) Implements IWrapARegistryKey.DeleteValue
    Public MustOverride Function GetSubKeyNames() As System.Collections.Generic.IEnumerable(Of String) Implements IWrapARegistryKey.GetSubKeyNames
    Public MustOverride Function OpenSubKey(ByVal subKeyName As String) As Obdedex.BuildingBlocks.Tracking.Contract.IWrapARegistryKey Implements IWrapARegistryKey.OpenSubKey
    Public MustOverride Function GetValue(Of T)(ByVal keyName As String) As T Implements IWrapARegistryKey.GetValue
    Public MustOverride Function GetValue(Of T)(ByVal keyName As String, ByVal defaultValue As T) As T Implements IWrapARegistryKey.GetValue

    Protected MustOverride Function GetValueInternally(ByVal name As String, ByVal defaultValue As Object) As Object


    Public Function GetValue(ByVal name As String, ByVal defaultValue As Boolean?) As Boolean? Implements IWrapARegistryKey.GetValue
        ' The default is boxed, so a default without a value arrives as Nothing, and a missing
        ' value then yields Nothing.
        Dim rawValue As Object = GetValueInternally(name, defaultValue)

        If rawValue Is Nothing Then
            Return Nothing
        End If

        Try
            ' A DWORD 1 gives True, 0 gives False and the string "True" gives True; a string like
            ' "yes" or a byte array ends in one of the handlers below and yields Nothing.
            Return Convert.ToBoolean(rawValue, CultureInfo.InvariantCulture)
        Catch ex As FormatException
            Return Nothing
        Catch ex As InvalidCastException
            Return Nothing
        End Try
    End Function

    Protected MustOverride Sub SetDWordValue(Of T)(ByVal valueKeyName As String, ByVal value As T)

    Public Sub SetValue(ByVal valueKeyName As String, ByVal value As Boolean?) Implements IWrapARegistryKey.SetValue
        ' Booleans are written through the DWORD hook, and a Nothing value clears the value if it
        ' is there.
        If Not value.HasValue Then
            If GetValueInternally(valueKeyName, Nothing) IsNot Nothing Then DeleteValue(valueKeyName)
            Return
        End If
        ' The Boolean itself is handed over, and how it becomes a DWORD is up to the subclass.
        SetDWordValue(valueKeyName, value.Value)
    End Sub

#Region "Dispose"
    Private _isDisposed As Boolean

    ''' <summary>
    ''' The base has no resources, so the disposing branch is empty and only the flag is recorded.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If _isDisposed = False Then
            If disposing Then
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    Protected Sub New()
    End Sub
End Class
