Imports System.Runtime.Serialization
Imports Obdedex.Base

Namespace AccuGold.Definitions.Exceptions

    ''' <summary>
    ''' A digitizer connection could not be established. It carries a short label for the user, the
    ''' device's error id and, for the faults that set one, a readable error description.
    ''' </summary>
    <Serializable()>
    Public Class ConnectionException
        Inherits DescriptiveException

        Public ReadOnly Property ErrorId As ErrorId = ErrorId.Empty

        Public Property ErrorDescription As String = String.Empty

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel)
            Me.ErrorId = errorId
        End Sub

        Public Sub New(message As String, shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(message, shortLabel)
            Me.ErrorId = errorId
        End Sub

        Public Sub New(message As String, shortLabel As ShortLabel, errorId As ErrorId, innerException As Exception)
            MyBase.New(message, shortLabel, innerException)
            Me.ErrorId = errorId
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
