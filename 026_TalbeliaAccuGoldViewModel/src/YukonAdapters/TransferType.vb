' String keys that name the transfer kinds (library JSON, library profiles and manual profiles),
' held as constants on a structure.
Namespace YukonAdapters
  Public Structure TransferType
    Public Const LibraryJson As String = "library_json"
    Public Const LibraryProfiles As String = "library_profiles"
    Public Const ManualProfiles As String = "manual_profiles"
  End Structure
End Namespace
