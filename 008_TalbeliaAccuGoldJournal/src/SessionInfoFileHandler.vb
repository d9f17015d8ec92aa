' Replaces the title line inside the Info entry of a session zip archive. The entry is read into
' memory as text and split into lines. The first line ending in the title identifier becomes the
' new title, a tab, and the identifier. The lines are then joined and written back under the same
' entry name.
Imports System.IO
Imports Obdedex.MeasurementFramework.Zip

Public Class SessionInfoFileHandler
  Implements ISessionInfoFileHandler

  Private Const InfoContentId As String = "Info"
  Private Const TitleIdentifier As String = "Title"
  Private Const IdIdentifier As String = "Id"


  Public Sub UpdateSessionTitle(fileName As String, title As String) Implements ISessionInfoFileHandler.UpdateSessionTitle
    Using zip As ZipFile = ZipFile.Read(fileName)
      Dim infoEntry As IAmAZipFileEntry = zip.Item(InfoContentId)
      ' The size only presets the buffer capacity; Position is reset after Extract so the reader
      ' starts at the beginning.
      Dim stream As MemoryStream = New MemoryStream(CType(infoEntry.UncompressedSize, Integer))
      infoEntry.Extract(stream)
      stream.Position = 0
      Dim infoContent As String
      Using reader As StreamReader = New StreamReader(stream)
        infoContent = reader.ReadToEnd
      End Using
      ' Empty lines are dropped and are not restored by the join; if no line matches, the entry is
      ' still rewritten without them.
      Dim lines As String() = infoContent.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
      For i As Integer = 0 To lines.Length - 1
        If lines(i).EndsWith(TitleIdentifier) Then
          lines(i) = $"{title}{vbTab}{TitleIdentifier}"
          Exit For
        End If
      Next

      Dim updatedContent As String = String.Join(Environment.NewLine, lines)
      zip.UpdateEntry(InfoContentId, updatedContent)
    End Using
  End Sub

End Class
