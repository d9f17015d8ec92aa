' Uploads the profile library to a Yukon device in two phases: first every file in the profile
' library directory, then library.json. Each phase runs an initialize, send and finalize sequence.
' Every request goes through ThrowIfNotSuccessful, which arms a fresh TaskCompletionSource, issues
' the call and blocks until one of the four client events completes it or five seconds pass. Files
' larger than ChunkSize are sent as 800-byte Base64 pieces, and each piece is awaited on its own.
' Whenever TransferState or TransfersDone changes, a FileTransferStateChangedMessage goes out on
' the UI dispatcher. A failure in either phase aborts the run, while success ends with library and
' settings refresh requests.
Imports System.IO
Imports System.IO.Abstractions
Imports System.IO.Hashing
Imports System.Text
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Yukon.YukonClient.Contracts
Namespace YukonAdapters
Public Class YukonFileTransferAdapter
    Implements IDisposable
    Implements IYukonFileTransmitter

    ''' <summary>
    ''' There is one client per protocol step, and each raises an event that a handler below feeds
    ''' into _transferResult.
    ''' </summary>
    Private ReadOnly _startFileTransferClient As ICanInitializeFileTransfer
    Private ReadOnly _transferFileClient As ICanTransferAFile
    Private ReadOnly _finalizeFileTransferClient As ICanFinalizeFileTransfer
    Private ReadOnly _abortFileTransferClient As ICanAbortFileTransfer
    Private ReadOnly _messenger As IMessenger
    ''' <summary>
    ''' Replaceable through the second constructor; the first constructor supplies a real
    ''' FileSystem.
    ''' </summary>
    Private _fileSystem As IFileSystem
    Private Shared ReadOnly _log As New Logger
    ''' <summary>
    ''' This is the largest byte count sent in one TransferFile call.
    ''' </summary>
    Private Const ChunkSize As Integer = 800
    ''' <summary>
    ''' Completed by whichever client event answers the request in flight, and replaced before every
    ''' request.
    ''' </summary>
    Private _transferResult As TaskCompletionSource(Of YukonDataDictionary)
    Private _aborted As Boolean
    ''' <summary>
    ''' Expected number of sends across both phases, used as the progress denominator.
    ''' </summary>
    Private _transferCount As Integer
    Private _transfersDone As Integer
    Private _transferState As String
    ''' <summary>
    ''' Holds the current phase's files, and briefly both phases' files while the total count is
    ''' computed.
    ''' </summary>
    Private _filesToTransfer() As FileInfoBase
    Private _activeFileTransferType As String


    ''' <summary>
    ''' Setting either property publishes a progress message, so assign the backing field when no
    ''' message should go out.
    ''' </summary>
    Private Property TransferState As String
        Get
            Return _transferState
        End Get
        Set(value As String)
            _transferState = value
            SendTransferStateChangedMessage()
        End Set
    End Property

    Private Property TransfersDone As Integer
        Get
            Return _transfersDone
        End Get
        Set(value As Integer)
            _transfersDone = value
            SendTransferStateChangedMessage()
        End Set
    End Property

    Public Sub New(startFileTransferClient As ICanInitializeFileTransfer,
                   transferFileClient As ICanTransferAFile,
                   finalizeFileTransferClient As ICanFinalizeFileTransfer,
                   abortFileTransferClient As ICanAbortFileTransfer,
                   messenger As IMessenger)
        Me.New(startFileTransferClient, transferFileClient, finalizeFileTransferClient, abortFileTransferClient, messenger, New FileSystem)
    End Sub

    Public Sub New(startFileTransferClient As ICanInitializeFileTransfer,
                   transferFileClient As ICanTransferAFile,
                   finalizeFileTransferClient As ICanFinalizeFileTransfer,
                   abortFileTransferClient As ICanAbortFileTransfer,
                   messenger As IMessenger,
                   fileSystem As IFileSystem)
        _startFileTransferClient = startFileTransferClient
        _transferFileClient = transferFileClient
        _finalizeFileTransferClient = finalizeFileTransferClient
        _abortFileTransferClient = abortFileTransferClient
        _messenger = messenger
        _fileSystem = fileSystem

        ' These handlers stay attached until Dispose removes them.
        AddHandler _startFileTransferClient.FileTransferInitialized, AddressOf OnFileTransferInitialized
        AddHandler _transferFileClient.FileTransferred, AddressOf OnFileTransferred
        AddHandler _finalizeFileTransferClient.FileTransferFinalized, AddressOf OnFileTransferFinalized
        AddHandler _abortFileTransferClient.FileTransferAborted, AddressOf OnFileTransferAborted

        ' Any RequestLibraryUpdateFileTransferMessage starts a transfer, and its content is
        ' ignored.
        _messenger.Register(Of RequestLibraryUpdateFileTransferMessage)(
            Me,
            Sub(x) TransferLibraryProfileFiles())
    End Sub

    ''' <summary>
    ''' This is to be run on a background thread
    ''' </summary>
    Private Sub TransferLibraryProfileFiles() Implements IYukonFileTransmitter.TransferLibraryProfileFiles
        ' Returns at once without awaiting, so callers learn the outcome only through state
        ' messages.
        Task.Run(Sub()
                     TransferLibraryProfileFilesAsync()
                 End Sub)
    End Sub

    ''' <summary>
    ''' Runs synchronously, blocking its thread on every device reply; both phases share one
    ''' progress count.
    ''' </summary>
    Private Sub TransferLibraryProfileFilesAsync()
        _aborted = False
        ' Individual profiles
        Dim profileFiles() As FileInfoBase = GetProfileFileInfo()

        Dim libraryJsonPath As String = Path.Combine(ResourcesPathHelper.YukonResourcesPath, "library.json")
        Dim libraryJson As FileInfoBase = _fileSystem.FileInfo.FromFileName(libraryJsonPath)

        ' The full list is built first so DetermineTransferCount covers both phases; the profile
        ' phase narrows the list again before sending.
        _filesToTransfer = profileFiles
        _filesToTransfer = _filesToTransfer.Concat({libraryJson}).ToArray()
        _transferCount = DetermineTransferCount()
        ' Assigning the field instead of the property resets progress without sending a message.
        _transfersDone = 0

        ' Transfer profiles
        Try
            _activeFileTransferType = "library_profiles"
            _filesToTransfer = profileFiles
            TransferState = My.Resources.ViewModelResources.FileTransferState_Initializing
            StartFileTransfer()
            TransferState = My.Resources.ViewModelResources.FileTransferState_Transferring
            SendFiles()
            FinishFileTransfer(True)
        Catch ex As Exception
            _log.Error("Error while transferring library profile files", ex)
            ' Returning here skips the library.json phase and leaves TransferState at Aborted.
            AbortFileTransfer()
            Return
        End Try

        ' Transfer library.json
        Try
            ' No Initializing label is shown for this phase, so the state stays at Transferring
            ' until finalizing.
            _activeFileTransferType = "library_json"
            _filesToTransfer = {libraryJson}
            StartFileTransfer()
            SendFiles()
            TransferState = My.Resources.ViewModelResources.FileTransferState_Finalizing
            FinishFileTransfer(True)
        Catch ex As Exception
            _log.Error("Error while transferring library json file", ex)
            AbortFileTransfer()
            Return
        End Try

        ' Update library
        _messenger.Send(Of RequestUpdateMeasurementProfileLibraryMessage)(New RequestUpdateMeasurementProfileLibraryMessage())
        _messenger.[Send](Of RequestGetSettingsMessage)(New RequestGetSettingsMessage())
        TransferState = My.Resources.ViewModelResources.FileTransferState_Done
    End Sub

    ''' <summary>
    ''' transfer_bytes is the raw byte total of the current phase, not the Base64 size actually
    ''' sent.
    ''' </summary>
    Private Sub StartFileTransfer()
        ThrowIfNotSuccessful(Sub() InitializeTransfer(_activeFileTransferType, DeterminTransferByte()))
    End Sub

    Private Sub SendFiles()
        For Each fileInfo As FileInfoBase In _filesToTransfer
            ' The test is strictly greater, so an 800-byte file is one plain send and an 801-byte
            ' file becomes chunks of 800 and 1.
            If fileInfo.Length > ChunkSize Then
                SendFileInChunks(fileInfo)
                Continue For
            End If

            ThrowIfNotSuccessful(Sub() SendSingleFile(fileInfo))
        Next
    End Sub

    Private Sub FinishFileTransfer(deleteTarget As Boolean)
        ThrowIfNotSuccessful(Sub() FinalizeTransfer(_activeFileTransferType, deleteTarget))
    End Sub

    Private Function GetProfileFileInfo() As FileInfoBase()
        Dim profilesDirectory As DirectoryInfoBase = _fileSystem.DirectoryInfo.FromDirectoryName(ResourcesPathHelper.ProfileLibraryPath)
        Dim profileFiles() As FileInfoBase = profilesDirectory.GetFiles()
        Return profileFiles
    End Function

    ''' <summary>
    ''' Ceiling division per file: 2000 bytes gives (2000 + 799) \ 800 = 3 sends, and 800 bytes
    ''' gives 1.
    ''' </summary>
    Private Function DetermineTransferCount() As Integer
        Dim count As Integer = 0
        For Each fileInfo As FileInfoBase In _filesToTransfer
            count += (fileInfo.Length + ChunkSize - 1) \ ChunkSize
        Next
        Return count
    End Function

    Private Function DeterminTransferByte() As Integer
        Dim count As Integer = 0
        For Each fileInfo As FileInfoBase In _filesToTransfer
            count += fileInfo.Length
        Next
        Return count
    End Function

    ''' <summary>
    ''' Turns one protocol request and its reply into either a normal return or an exception, so
    ''' callers treat each device step as a blocking call.
    ''' </summary>
    Private Sub ThrowIfNotSuccessful(action As Action)
        ' Created before the action runs, because the reply event can arrive while the request
        ' call is still executing.
        _transferResult = New TaskCompletionSource(Of YukonDataDictionary)()
        action.Invoke()

        ' Waits up to 5000 ms, and whichever task finishes first decides between reading the reply
        ' and throwing a timeout.
        If Task.WhenAny(_transferResult.Task, Task.Delay(5000)).Result Is _transferResult.Task Then
            Dim result As YukonDataDictionary = _transferResult.Task.Result
            ' A reply with an ErrorCode key counts as failure, and its ErrorDescription becomes
            ' the message; any other reply counts as success.
            If result.ContainsKey("ErrorCode") Then
                Throw New YukonFileTransferException("File transfer failed: " & result.Item("ErrorDescription"))
            End If
        Else
            Throw New YukonFileTransferException("Timeout waiting for file transfer result.")
        End If
    End Sub

    Private Sub InitializeTransfer(_transferType As String,
                                   transferBytes As Integer)
        Dim dict = New YukonDataDictionary
        dict.Add("transfer_type", _transferType)
        dict.Add("transfer_type_crc", GenerateCrcString(_transferType))
        dict.Add("transfer_bytes", transferBytes)
        _startFileTransferClient.InitializeFileTransfer(dict)
    End Sub

    ''' <summary>
    ''' Slices the whole file in memory. For 2000 bytes, i runs 0 to 2, startIndex is 0, 800 and
    ''' 1600, and chunkRange is 800, 800 and 400.
    ''' </summary>
    Private Sub SendFileInChunks(fileInfo As FileInfoBase)
        Dim fileBytes() As Byte = _fileSystem.File.ReadAllBytes(fileInfo.FullName)
        For i As Integer = 0 To ((fileBytes.Length + ChunkSize - 1) \ ChunkSize) - 1
            Dim startIndex As Integer = i * ChunkSize
            Dim chunkRange = Math.Min(ChunkSize, fileBytes.Length - startIndex)
            Dim currentChunk(chunkRange - 1) As Byte
            Array.Copy(fileBytes, startIndex, currentChunk, 0, chunkRange)
            ' Every chunk, the first included, is sent with append True and waits for its own
            ' reply.
            ThrowIfNotSuccessful(Sub() TransferFile(fileInfo.Name, currentChunk, True))
        Next
    End Sub

    ''' <summary>
    ''' Sent with append False; the caller in SendFiles waits for the reply.
    ''' </summary>
    Private Sub SendSingleFile(fileInfo As FileInfoBase)
        Dim fileBytes() As Byte = _fileSystem.File.ReadAllBytes(fileInfo.FullName)
        TransferFile(fileInfo.Name, fileBytes, False)
    End Sub

    Private Sub FinalizeTransfer(transferType As String,
                                 deleteTarget As Boolean)
        Dim dict = New YukonDataDictionary
        dict.Add("transfer_type", transferType)
        dict.Add("transfer_type_crc", GenerateCrcString(transferType))
        dict.Add("delete_target", deleteTarget)
        _finalizeFileTransferClient.FinalizeFileTransfer(dict)
    End Sub

    ''' <summary>
    ''' Nothing waits for the abort reply; OnFileTransferAborted only completes a still-pending
    ''' _transferResult.
    ''' </summary>
    Private Sub AbortFileTransfer()
        _aborted = True
        TransferState = My.Resources.ViewModelResources.FileTransferState_Aborted
        _abortFileTransferClient.AbortFileTransfer()
    End Sub

    Private Function GenerateCrcString(value As String) As String
        ' Hex gives uppercase digits without leading zeros, so a CRC of &H1A2B becomes 1A2B and is
        ' padded to 00001A2B.
        Return Hex(Crc32.HashToUInt32(Encoding.UTF8.GetBytes(value))).PadLeft(8, "0")
    End Function

    Private Sub TransferFile(fileName As String,
                             fileContent() As Byte,
                             append As Boolean)
        Dim dict = New YukonDataDictionary
        dict.Add("filename", fileName)
        dict.Add("filename_crc", GenerateCrcString(fileName))
        ' filecontent_crc is computed over the Base64 text, not over the raw bytes.
        Dim stringContent = Convert.ToBase64String(fileContent)
        dict.Add("filecontent", stringContent)
        dict.Add("filecontent_crc", GenerateCrcString(stringContent))
        dict.Add("append", append)
        _transferFileClient.TransferFile(dict)
        ' Counts the send before its reply arrives, and goes through the property so progress is
        ' published.
        TransfersDone += 1
    End Sub

    Private Sub SendTransferStateChangedMessage()
        ' With 3 of 12 sends done, progress is 0.25. Both values are copied to locals so the
        ' queued UI call sends this snapshot even if the fields change first.
        Dim progress As Double = _transfersDone / _transferCount
        Dim state As String = _transferState
        DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                  _messenger.Send(New FileTransferStateChangedMessage(progress, state))
                                              End Sub)
    End Sub

    ''' <summary>
    ''' All four handlers complete the same _transferResult, so a reply is matched to its request
    ''' only by arrival order; TrySetResult ignores replies once it is completed.
    ''' </summary>
    Private Sub OnFileTransferInitialized(sender As Object,
                                          e As YukonDataEventArgs)
        _log.Debug("File transfer initialized.")
        _transferResult.TrySetResult(e.Results)
    End Sub

    Private Sub OnFileTransferred(sender As Object,
                                  e As YukonDataEventArgs)
        _log.Debug("File transferred.")
        _transferResult.TrySetResult(e.Results)
    End Sub

    Private Sub OnFileTransferFinalized(sender As Object,
                                        e As YukonDataEventArgs)
        _log.Debug("File transfer finalized.")
        _transferResult.TrySetResult(e.Results)
    End Sub

    Private Sub OnFileTransferAborted(sender As Object,
                                      e As YukonDataEventArgs)
        _log.Debug("File transfer aborted.")
        _transferResult.TrySetResult(e.Results)
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Detaches the client events and the messenger registration, and later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose managed state (managed objects).
                RemoveHandler _startFileTransferClient.FileTransferInitialized, AddressOf OnFileTransferInitialized
                RemoveHandler _transferFileClient.FileTransferred, AddressOf OnFileTransferred
                RemoveHandler _finalizeFileTransferClient.FileTransferFinalized, AddressOf OnFileTransferFinalized
                RemoveHandler _abortFileTransferClient.FileTransferAborted, AddressOf OnFileTransferAborted
                _messenger.Unregister(Of RequestLibraryUpdateFileTransferMessage)(Me)
            End If
        End If
        disposedValue = True
    End Sub

    ' Visual Basic added this code to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
