''' <summary>
''' Smooths a waveform with a centred moving average: each output sample is the mean of the input
''' samples from halfFilterWidth before to halfFilterWidth after it. Near either end the window is
''' clipped to the array, so fewer samples are averaged there. An even width behaves like the next
''' odd width: 4 and 5 both give a half-width of 2 and a 5-sample window. For input [1,2,3,4,5] and
''' width 3, index 0 averages indices 0..1 to 1.5 and index 2 averages 2,3,4 to 3. Iterations run in
''' parallel, but each writes only its own output slot and reads only the input. An empty input
''' returns an empty array, and a width of 0 or 1 copies the input.
''' </summary>
Public NotInheritable Class BoxFilter

    Private Sub New()
    End Sub

    Public Shared Function Filter(ByVal inputWave() As Single, ByVal filterWidth As Integer) As Single()

        Dim sampleCount As Integer = inputWave.Length - 1
        Dim filteredWave(sampleCount) As Single
        Dim halfFilterWidth As Integer

        If filterWidth Mod 2 = 0 Then
            halfFilterWidth = filterWidth / 2
        Else
            halfFilterWidth = (filterWidth - 1) / 2
        End If

        Parallel.For(0, sampleCount + 1, Sub(sampleIndex As Integer)
                                             Dim start As Integer = sampleIndex - halfFilterWidth
                                             Dim endIndex As Integer = sampleIndex + halfFilterWidth
                                             If start < 0 Then
                                                 start = 0
                                             End If
                                             If endIndex > sampleCount Then
                                                 endIndex = sampleCount
                                             End If
                                             Dim sum As Single = 0
                                             Dim sampleInterval As Integer

                                             For j As Integer = start To endIndex
                                                 sum += inputWave(j)
                                             Next

                                             sampleInterval = endIndex - start + 1
                                             Dim averageValue As Single = sum / sampleInterval

                                             filteredWave(sampleIndex) = averageValue
                                         End Sub)
        Return filteredWave
    End Function
End Class
