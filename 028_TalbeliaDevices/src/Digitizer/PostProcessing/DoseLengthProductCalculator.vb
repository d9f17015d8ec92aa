' Returns the given dose multiplied by ten and holds no state.
Namespace Digitizer.PostProcessing
  Friend Class DoseLengthProductCalculator

    Public Shared Function Calculate(dose As Double) As Double
      Return dose * 10
    End Function
  End Class
End Namespace
