' Carries a file transfer's progress and state text through the MVVM Light messenger; both
' properties stay settable after construction.
Imports GalaSoft.MvvmLight.Messaging

Public Class FileTransferStateChangedMessage : Inherits MessageBase
    Public Property TransferProgress As Double
    Public Property TransferState As String
    Public Sub New(progress As Double, state As String)
        Me.TransferProgress = progress
        Me.TransferState = state
    End Sub
End Class
