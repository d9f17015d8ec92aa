''' <summary>
''' Device defaults: a chamber averages 3 values per peak and has a rise time of 27700 µs (the
''' defaults of 028's ChamberSettings).
''' </summary>
Public NotInheritable Class Constants

    Public Const DefaultChamberAveragesInPeaks As Integer = 3

    Public Const DefaultProtocolRiseTimeMicroseconds As Integer = 27700

    Private Sub New()
    End Sub

End Class
