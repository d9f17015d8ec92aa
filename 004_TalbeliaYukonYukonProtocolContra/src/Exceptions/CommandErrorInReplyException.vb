' Reports a command whose reply signaled an error, keeping the raw reply text and its parsed
' results. It derives from CommandFailedException, so handlers for failed commands also catch it.
Imports System.Text

Namespace Exceptions

    Public Class CommandErrorInReplyException
        Inherits CommandFailedException

        Public ReadOnly Property Reply As String

        Public ReadOnly Property Results As IdTupleDictionary

        ''' <summary>
        ''' Uses a fixed message ending in a space; Reply and Results are stored as given, Nothing
        ''' included.
        ''' </summary>
        Public Sub New(reply As String, results As IdTupleDictionary)
            MyBase.New("Command was not successful. ")
            Me.Reply = reply
            Me.Results = results

        End Sub

        Public Sub New(message As String, reply As String, results As IdTupleDictionary)
            MyBase.New(message)
            Me.Reply = reply
            Me.Results = results

        End Sub

        Public Sub New(message As String, reply As String, results As IdTupleDictionary, inner As Exception)
            MyBase.New(message, inner)
            Me.Reply = reply
            Me.Results = results

        End Sub

        ''' <summary>
        ''' Produces the type name, the message, then Reply in quotes, any inner exception block and
        ''' the stack trace; Results is left out of this text, so read the property for parsed data.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim builder = New StringBuilder()

            builder.Append(Me.GetType().FullName & ": ")
            builder.Append(Message & " ")
            builder.Append(" Reply: """ & Reply & """" & vbNewLine)

            If InnerException IsNot Nothing Then
                builder.Append(" ---> " & InnerException.ToString() & vbNewLine & " --- End of inner exception stack trace ---" & vbNewLine)

            End If

            If StackTrace IsNot Nothing Then
                builder.Append(StackTrace)

            End If

            Return builder.ToString()

        End Function

    End Class

End Namespace
