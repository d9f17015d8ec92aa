Imports System.IO

Namespace Zip

    ''' <summary>
    ''' One entry of a <see cref="ZipFile"/>: its name inside the archive and its content.
    ''' </summary>
    Public Interface IAmAZipFileEntry
        ReadOnly Property FileName As String
        ReadOnly Property UncompressedSize As Long
        ''' <summary>
        ''' Writes the uncompressed content to the stream, leaving the stream at its end.
        ''' </summary>
        Sub Extract(stream As Stream)
    End Interface

    Friend Class ZipFileEntry
        Implements IAmAZipFileEntry

        Friend Sub New(fileName As String, content As Byte())
            Me.FileName = fileName
            Me.Content = content
        End Sub

        Public ReadOnly Property FileName As String Implements IAmAZipFileEntry.FileName

        ''' <summary>
        ''' Nothing for a directory entry (a name ending in "/").
        ''' </summary>
        Friend ReadOnly Property Content As Byte()

        Friend ReadOnly Property IsDirectory As Boolean
            Get
                Return Content Is Nothing
            End Get
        End Property

        Public ReadOnly Property UncompressedSize As Long Implements IAmAZipFileEntry.UncompressedSize
            Get
                Return If(Content Is Nothing, 0, Content.LongLength)
            End Get
        End Property

        Public Sub Extract(stream As Stream) Implements IAmAZipFileEntry.Extract
            If Content IsNot Nothing Then stream.Write(Content, 0, Content.Length)
        End Sub
    End Class

End Namespace
