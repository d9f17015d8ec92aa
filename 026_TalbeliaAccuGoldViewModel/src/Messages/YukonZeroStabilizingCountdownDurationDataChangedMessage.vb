' GenericMessage whose Content is a YukonZeroStabilizingCountdownDurationData instance, passed
' through the constructor unchanged for receivers to read through Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages

    Public Class YukonZeroStabilizingCountdownDurationDataChangedMessage
        Inherits GenericMessage(Of YukonZeroStabilizingCountdownDurationData)

        Public Sub New(data As YukonZeroStabilizingCountdownDurationData)
            MyBase.New(data)
        End Sub
    End Class
End Namespace
