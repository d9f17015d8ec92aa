Namespace Crash
    Public Class RecipientInformation
        ''' <summary>
        ''' Starts as an empty MailContent, so it is never Nothing until reassigned.
        ''' </summary>
        Public Property MailContent As New MailContent()
    End Class
End Namespace
