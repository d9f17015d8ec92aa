' Clipboard wrapper that can clear the clipboard or put text on it.
Namespace Helpers
Public Interface IWrapTheClipboard
    Sub Clear()
    Sub SetText(ByVal text As String)
End Interface
End Namespace
