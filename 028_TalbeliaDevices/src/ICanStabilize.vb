Imports System.ComponentModel

''' <summary>
''' A common denominator to all operations that can be stabilized.
''' </summary>
Public Interface ICanStabilize
    ''' <summary>
    ''' Seconds left before stabilization ends.
    ''' </summary>
    ReadOnly Property StabilizationCountDownSeconds As Integer
    Sub CancelStabilization()
End Interface
