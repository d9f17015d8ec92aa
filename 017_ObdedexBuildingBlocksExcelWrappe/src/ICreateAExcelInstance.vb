''' <summary>
''' Factory contract that yields either a bare Excel instance or a window wrapping one.
''' </summary>
Public Interface ICreateAExcelInstance
    Function CreateExcelWindow() As IAmAExcelWindow

    Function CreateExcelInstance() As IAmAExcelInstance
End Interface
