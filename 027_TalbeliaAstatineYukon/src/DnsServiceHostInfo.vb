''' <summary>
''' Immutable snapshot of one discovered host's id, display name and address.
''' </summary>
Public Structure DnsServiceHostInfo
  Public Sub New(id As String, displayName As String, iPAddress As String)
    Me.Id = id
    Me.DisplayName = displayName
    Me.IPAddress = iPAddress
  End Sub

  Public ReadOnly Id As String
  Public ReadOnly DisplayName As String
  Public ReadOnly IPAddress As String
End Structure
