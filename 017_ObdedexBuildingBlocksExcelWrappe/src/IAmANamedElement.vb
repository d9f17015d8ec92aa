''' <summary>
''' Gives each wrapped element a read-only name, shared by workbooks and worksheets.
''' </summary>
Public Interface IAmANamedElement
    ReadOnly Property Name As String
End Interface
