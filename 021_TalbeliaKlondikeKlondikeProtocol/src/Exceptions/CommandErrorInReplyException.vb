Imports System.Diagnostics.CodeAnalysis
Imports System.Text

Namespace Exceptions
''' <summary>
''' Represents an exception thrown when operation requested results in error detailed in the <see cref="Reply"/>.
''' </summary>
<SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")>
Public Class CommandErrorInReplyException
   Inherits CommandFailedException

   ''' <summary>
   ''' Gets the Reply of the faulted command that caused this error.
   ''' </summary>
   ''' <value>
   ''' The corresponding reply.
   ''' </value>
   Public ReadOnly Property Reply As String

   ''' <summary>
   ''' Gets the command extracted results from the reply.
   ''' </summary>
   ''' <value>
   ''' A dictionary of results.
   ''' </value>
   Public ReadOnly Property Results As IdTupleDictionary

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandErrorInReplyException" /> class with the specified reply and results.
   ''' </summary>
   ''' <param name="reply">The reply.</param>
   ''' <param name="results">The results.</param>
   Public Sub New(reply As String, results As IdTupleDictionary)
      ' Uses a fixed message; the reply and its parsed results carry the specifics.
      MyBase.New("Command was not successful. ")
      Me.Reply = reply
      ' Results is stored as given, with no null check, and ToString never reads it.
      Me.Results = results
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandErrorInReplyException" /> class with the specified message, reply and results.
   ''' </summary>
   ''' <param name="message">The message.</param>
   ''' <param name="reply">The reply.</param>
   ''' <param name="results">The results.</param>
   Public Sub New(message As String, reply As String, results As IdTupleDictionary)
      MyBase.New(message)
      Me.Reply = reply
      Me.Results = results
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="CommandErrorInReplyException" /> class with the specified message, reply, results and inner exception.
   ''' </summary>
   ''' <param name="message">The message.</param>
   ''' <param name="reply">The reply.</param>
   ''' <param name="results">The results.</param>
   ''' <param name="inner">The inner exception.</param>
   Public Sub New(message As String, reply As String, results As IdTupleDictionary, inner As Exception)
      MyBase.New(message, inner)
      Me.Reply = reply
      Me.Results = results
   End Sub

   ''' <summary>
   '''   Provides a string representation of the exception.
   ''' </summary>
   ''' <returns>
   '''  A textual representation.
   ''' </returns>
   Public Overrides Function ToString() As String
      Dim s As New StringBuilder()
      ' The output is type name, message, quoted reply, optional inner exception, then stack
      ' trace.
      s.Append(Me.GetType().FullName + ": ")
      s.Append(Message + " ")
      ' A Nothing Reply concatenates as empty text here rather than throwing.
      s.Append(" Reply: """ + Reply + """" + vbCrLf)
      If Me.InnerException IsNot Nothing Then
         ' Mirrors the framework's inner exception markers so the nested trace reads in the
         ' familiar form.
         s.Append(" ---> " + Me.InnerException.ToString() + vbCrLf + " --- End of inner exception stack trace ---" + vbCrLf)
      End If

      ' StackTrace is Nothing until the exception has been thrown, so an unthrown instance prints
      ' no trace.
      If Me.StackTrace IsNot Nothing Then s.Append(Me.StackTrace)
      Return s.ToString()
   End Function
End Class
End Namespace
