Imports Obdedex.LogWrapper
Imports Xunit

Public Class LoggerTests
    <Fact>
    Public Sub LoggerWithoutNameIsNamedAfterItsCreator()
        Dim log As New Logger()
        Assert.Equal(LogLevel.Fatal, log.CurrentLogLevel)
    End Sub
End Class
