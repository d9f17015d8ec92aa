' Adapts the generic port scanner for this device. It sends a framed system-state query as the
' probe and accepts a port when the reply contains the matching OK line.
Imports Obdedex.BuildingBlocks.Serial
Imports Obdedex.BuildingBlocks.Serial.Contract

Public Class YukonSerialPortScanner
    Inherits SerialPortScanner

    Public Sub New(ByVal serialPortEnumerator As ISerialPortEnumerator, ByVal portCreator As ISerialPortFactory)
        MyBase.New(serialPortEnumerator, portCreator)
    End Sub


    Protected Overrides ReadOnly Property TestCommand As String
        Get
            Return "000017 1 GET /system/state "
        End Get
    End Property

    Protected Overrides Function AnswerIsAsExpected(ByVal answer As String) As Boolean
        ' A substring match tolerates other text around the expected line in the reply.
        Return answer.Contains("1 OK GET /system/state")
    End Function
End Class
