''' <summary>
''' Origin of a session summary; ToSessionMetaInfo always sets Local.
''' </summary>
Public Enum SessionSource
    Unknown
    Local
End Enum
