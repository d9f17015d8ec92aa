Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Obdedex.Base
Imports Xunit

Public Class DescriptiveExceptionTests
    <Fact>
    Public Sub LabelIsTheMessageAndSurvivesSerialization()
        ' ToLabel wraps the text, and Message reports that text unchanged.
        Dim original As New DescriptiveException("Bias voltage out of range".ToLabel())
        Assert.Equal("Bias voltage out of range", original.Message)

        Dim formatter As New BinaryFormatter()
        Using stream As New MemoryStream()
            formatter.Serialize(stream, original)
            ' Rewinding is needed; otherwise Deserialize starts reading at the end of what
            ' Serialize wrote.
            stream.Position = 0
            Dim copy = DirectCast(formatter.Deserialize(stream), DescriptiveException)

            ' The round trip must keep both the label and the message.
            Assert.Equal(original.ShortLabel, copy.ShortLabel)
            Assert.Equal(original.Message, copy.Message)
        End Using
    End Sub
End Class
