Namespace Crash
    ''' <summary>
    ''' The e-mail the user is offered for a crash report: to SupportAddress, with Name as its
    ''' subject and Body as its text.
    ''' </summary>
    Public Class MailContent
        Public Property Name As String
        Public Property Body As String
        Public Property SupportAddress As String
    End Class
End Namespace
