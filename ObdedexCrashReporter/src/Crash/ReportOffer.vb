Imports System.Runtime.CompilerServices
Imports System.Windows

Namespace Crash
    ''' <summary>
    ''' Asks the user whether to write the support e-mail for a report; yes opens the user's mail
    ''' program with address, subject and text filled in and the report's path to attach.
    ''' </summary>
    Friend NotInheritable Class ReportOffer
        Private Sub New()
        End Sub

        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Shared Sub Offer(reportPath As String, mail As MailContent)
            Dim question = $"An unexpected error occurred. A report was written to:{vbCrLf}{reportPath}{vbCrLf}{vbCrLf}Write an e-mail with it to {mail.SupportAddress}?"
            If MessageBox.Show(question, mail.Name, MessageBoxButton.YesNo, MessageBoxImage.Error) <> MessageBoxResult.Yes Then Return
            Dim body = $"{mail.Body}{vbCrLf}{vbCrLf}{reportPath}"
            Process.Start($"mailto:{mail.SupportAddress}?subject={Uri.EscapeDataString(If(mail.Name, ""))}&body={Uri.EscapeDataString(If(body, ""))}")
        End Sub
    End Class
End Namespace
