' Defines the specific measurement-loop exceptions. Where a subclass sets its own text, it does so
' only in the parameterless constructor. All other constructors keep the generic loop-error text
' set by MeasurementLoopException.
Imports System.Runtime.Serialization
<Serializable()> Public Class MeasurementLoopCanNotStartException
    Inherits MeasurementLoopException
    Public Sub New()
        ' This overwrites the generic loop-error text. Constructing with a message keeps the
        ' generic text instead.
        MyBase.New()
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextLoopCanNotStart
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class


''' <summary>
''' No constructor here sets a description, so every instance carries the generic loop-error text.
''' </summary>
<Serializable()> Public Class MeasurementLoopOutOfSyncException
    Inherits MeasurementLoopException
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class


''' <summary>
''' An invalid USB handle also keeps the generic loop-error text for every constructor.
''' </summary>
<Serializable()> Public Class MeasurementLoopInvalidUsbHandleException
    Inherits MeasurementLoopException
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

''' <summary>
''' Stopping communication reuses the generic loop-error text for every constructor.
''' </summary>
<Serializable()> Public Class MeasurementLoopStopCommunicationException
    Inherits MeasurementLoopException
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

''' <summary>
''' A time-out likewise shows the generic loop-error text, whichever constructor is used.
''' </summary>
<Serializable()> Public Class MeasurementLoopTimeOutException
    Inherits MeasurementLoopException
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

<Serializable()> Public Class MeasurementLoopExcessiveGapsException
    Inherits MeasurementLoopException

    Public Sub New()
        MyBase.New()
        ' Only the parameterless constructor shows the transmission-gaps text. The others keep the
        ' generic loop-error text.
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextTransmissionGaps
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

<Serializable()> Public Class MeasurementLoopConnectionLostException
    Inherits MeasurementLoopException

    Public Sub New()
        MyBase.New()
        ' Only the parameterless constructor replaces the generic loop-error text with the
        ' connection-lost text.
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextConnectionLost
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

<Serializable()> Public Class MeasurementLoopExceedingRefineBlocksException
    Inherits MeasurementLoopException

    Public Sub New()
        MyBase.New()
        ' Only the parameterless constructor replaces the generic loop-error text with the
        ' refine-blocks text. Construction with a message or through deserialization keeps the
        ' generic text.
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextExceedingRefineBlocks
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
