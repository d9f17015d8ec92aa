' Forwards clearing and text copying to the WPF clipboard behind an interface. A failed copy is
' logged and then rethrown, so callers still see the exception.
Imports Obdedex.LogWrapper
Imports System.Windows

Namespace Helpers
Public Class ClipboardWrapper
  Implements IWrapTheClipboard

  Private Shared ReadOnly Log As New Logger

  Public Sub Clear() Implements IWrapTheClipboard.Clear
    Clipboard.Clear()
  End Sub

  Public Sub SetText(ByVal text As String) Implements IWrapTheClipboard.SetText
    Try
      Clipboard.SetDataObject(text)
    Catch ex As Exception
      Log.Log(LogLevel.Error, "Copy to clipboard failed", ex)
      Throw
    End Try
  End Sub
End Class
End Namespace
