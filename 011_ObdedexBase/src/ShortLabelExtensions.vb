''' <summary>
''' Adds a ToLabel extension that wraps any string in a ShortLabel.
''' </summary>
Public Module ShortLabelExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToLabel(label As String) As ShortLabel
        Return New ShortLabel(label)
    End Function

End Module
