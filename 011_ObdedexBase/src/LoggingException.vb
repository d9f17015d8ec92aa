' Abstract exception base whose constructors all write a Debug entry through one shared Logger,
' including the deserializing constructor. Each entry names the concrete type and its stack trace,
' so every created or deserialized instance is logged once.
Imports System.Runtime.Serialization
Imports Obdedex.LogWrapper

<Serializable()> _
Public MustInherit Class LoggingException
    Inherits Exception

    Private Shared ReadOnly Log As New Logger("Obdedex.Base.LoggingException")

    Protected Sub New()
        LogExceptionCreation()
    End Sub

    Protected Sub New(message As String)
        MyBase.New(message)
        LogExceptionCreation()
    End Sub

    Protected Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)

        LogExceptionCreation()
    End Sub

    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)

        LogExceptionCreation()
    End Sub

    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Private Sub LogExceptionCreation()
        ' This runs during construction, before any throw, so StackTrace is usually still empty
        ' unless the instance was deserialized.
        Log.Log(LogLevel.Debug, Me, _
                  "Exception created: {0}. StackTrace: {1}", _
                  New Object() {Me.GetType(), Me.StackTrace})
    End Sub
End Class
