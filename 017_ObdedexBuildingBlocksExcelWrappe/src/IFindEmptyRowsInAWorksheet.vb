''' <summary>
''' Finds a worksheet's first empty row number, accepting the interface or the concrete Worksheet
''' class.
''' </summary>
Public Interface IFindEmptyRowsInAWorksheet
    Function GetFirstEmptyRowNumber(worksheet As IAmAWorksheet) As Long
    Function GetFirstEmptyRowNumber(worksheet As Worksheet) As Long
End Interface
