' Smooths a wave with a moving average, where each output sample is the mean of the inputs within
' half the filter width on either side. Near the ends the window is clipped to the array, and the
' sum is divided by the number of samples actually used. Samples are computed in parallel. Each
' iteration only reads the input and writes its own result slot. Empty input gives an empty
' result.
Imports System.Threading.Tasks

Namespace Digitizer.PostProcessing
    Public NotInheritable Class BoxFilter

        ''' <summary>
        ''' The private constructor blocks instantiation, so the class is used only through the
        ''' shared Filter.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Filter(inputWave As Single(), filterWidth As Integer) As Single()
            Dim halfFilterWidth As Integer
            Dim lastValueInInput As Integer = inputWave.Length - 1
            Dim resultWave(lastValueInInput) As Single

            ' Even and odd widths both end up with a window of 2*half+1 samples. Width 4 gives
            ' half 2, a 5-sample window. Width 5 also gives half 2, a 5-sample window.
            If (filterWidth Mod 2 = 0) Then
                halfFilterWidth = filterWidth / 2
            Else
                halfFilterWidth = (filterWidth - 1) / 2
            End If

            Parallel.For(0, lastValueInInput + 1, Sub(sampleIndex As Integer)
                                                      Dim actualFilterWidth As Integer
                                                      Dim sum As Single = 0
                                                      Dim filterResult As Single

                                                      Dim filterLeft As Integer = sampleIndex - halfFilterWidth
                                                      Dim filterRight As Integer = sampleIndex + halfFilterWidth

                                                      ' Clipping at the edges shrinks the divisor too.
                                                      ' With half 2 at index 0, the window is 0..2 and the
                                                      ' sum is divided by 3, not 5.
                                                      If (filterLeft < 0) Then filterLeft = 0
                                                      If (filterRight > lastValueInInput) Then filterRight = lastValueInInput

                                                      For i = filterLeft To filterRight
                                                          sum += (inputWave(i))
                                                      Next

                                                      actualFilterWidth = filterRight - filterLeft + 1
                                                      filterResult = sum / actualFilterWidth

                                                      resultWave(sampleIndex) = filterResult
                                                  End Sub)
            Return resultWave
        End Function
    End Class
End Namespace
