Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Xunit

''' <summary>
''' A session start asks for the trial state by message; a trial with no measurements left refuses the start.
''' </summary>
Public Class TrialModeTests

    ''' <summary>
    ''' Counts Start calls. Stop is not needed by this test and does nothing.
    ''' </summary>
    Private Class SessionController
        Implements IControlAYukonSession
        Public Starts As Integer
        Public Sub Start() Implements IControlAYukonSession.Start
            Starts += 1
        End Sub
        Public Sub [Stop]() Implements IControlAYukonSession.Stop
        End Sub
    End Class

    ''' <summary>
    ''' Only an active trial with zero measurements left refuses the start. Three remaining, or an
    ''' inactive trial even at zero, lets exactly one start through.
    ''' </summary>
    <Theory>
    <InlineData(0, True, 0)>
    <InlineData(3, True, 1)>
    <InlineData(0, False, 1)>
    Public Sub SessionStartIsRefusedOnlyByAnActiveTrialAtZero(remaining As Integer, active As Boolean, expectedStarts As Integer)
        Dim messenger As New Messenger()
        Dim controller As New SessionController()
        Dim toasts As New List(Of ShowToastMessage)
        ' The trial query is answered synchronously through the message's callback.
        messenger.Register(Of GetTrialModeMessage)(Me, Sub(m) m.Execute(New TrialMode(remaining, active)))
        messenger.Register(Of ShowToastMessage)(Me, Sub(m) toasts.Add(m))

        Using adapter As New IpYukonSessionControlAdapter(controller, messenger)
            messenger.Send(New RequestOpenDeviceConnectionMessage())
        End Using

        Assert.Equal(expectedStarts, controller.Starts)
        ' The expired-trial toast must appear exactly when the start is refused, and never when a
        ' start happens.
        Assert.Equal(expectedStarts = 0, toasts.Any(Function(t) TypeOf t.Content Is Toast.ToastTrialModeExpired))
    End Sub
End Class
