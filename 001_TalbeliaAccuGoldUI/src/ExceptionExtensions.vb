Imports System.Runtime.CompilerServices

''' <summary>
''' The text an exception is written to the debug output with.
''' </summary>
Module ExceptionExtensions
    ''' <summary>
    ''' Type, message, stack trace and inner exceptions, as Exception.ToString gives them.
    ''' </summary>
    <Extension>
    Public Function ToLogString(ex As Exception) As String
        Return ex.ToString()
    End Function
End Module
