Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
''' <summary>
''' Listens for TriggerModeDataChanged messages from the passed in IReportTriggerModeData object.
''' Each time teh message is heard the object sends the current trigger mode via a 
''' KlondikeTriggerModeChangedMessage message.

''' Requirement References 
'''   Requirement 1.3.1: Trigger Modes
'''   Requirement 1.3.1.2: Freerun
'''   Requirement 1.3.1.3: Manual
'''   Requirement 1.3.1.4: Freerun to Manual
'''   Obvalia HL-18-39, Control Window, Manual Mode Button
'''   Obvalia HL-18-119, Control Window, Freerun Mode Button

''' </summary>
Public Class TriggerModeDataAdapter
    Implements IDisposable

    Private Const DgTriggerModeIdentifier As String = "DgTriggerMode"
    Private ReadOnly _triggerModeOwner As IReportTriggerModeData

    Public Sub New(ByVal triggerModeOwner As IReportTriggerModeData)
        If triggerModeOwner Is Nothing Then
            Throw New ArgumentNullException(NameOf(triggerModeOwner))
        End If

        _triggerModeOwner = triggerModeOwner
        ' The owner is checked for Nothing above, so the handler can always be attached here and
        ' removed on dispose.
        AddHandler _triggerModeOwner.TriggerModeDataChanged, AddressOf OnTriggerModeChangedEvent
    End Sub

    ''' <summary>
    ''' Sent on the default messenger. An empty or unreadable report still sends a message, carrying
    ''' Automatic.
    ''' </summary>
    Private Sub OnTriggerModeChangedEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        Dim mode As KlondikeTriggerMode
        mode = Convert(e.Results)
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(New KlondikeTriggerModeChangedMessage(mode))
    End Sub

    Private Shared Function Convert(ByVal data As KlondikeDataDictionary) As KlondikeTriggerMode
        ' Automatic is the fallback for an empty report, a missing key or text that does not
        ' parse.
        Dim result As KlondikeTriggerMode = KlondikeTriggerMode.Automatic
        If data.Count = 0 Then
            Return result
        End If

        Dim converted As ReadOnlyRawResultDictionary
        Dim converter As New KlondikeDataToRawResultsConverter()
        converted = converter.Convert(data)

        If converted.ContainsKey(DgTriggerModeIdentifier) Then
            ' On failure TryParse leaves result at the enum's default value, so Automatic must be
            ' set again. Numeric strings parse even if they name no member.
            If [Enum].TryParse(CStr(converted(DgTriggerModeIdentifier).Result), result) = False Then
                result = KlondikeTriggerMode.Automatic
            End If
        End If

        Return result
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not (_triggerModeOwner Is Nothing) Then
                    RemoveHandler _triggerModeOwner.TriggerModeDataChanged, AddressOf OnTriggerModeChangedEvent
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
End Namespace
