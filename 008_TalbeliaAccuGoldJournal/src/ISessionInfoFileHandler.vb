''' <summary>
''' Rewrites the title stored in a session file, selected by its file name.
''' </summary>
Public Interface ISessionInfoFileHandler
    Sub UpdateSessionTitle(fileName as String, title as String)
End Interface
