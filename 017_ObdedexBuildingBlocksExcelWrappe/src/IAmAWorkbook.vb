' Describes a named workbook whose worksheets come as a read-only collection.
Imports System.Collections.Generic

Public Interface IAmAWorkbook
    Inherits IAmANamedElement

    ReadOnly Property Worksheets As IReadOnlyCollection(Of IAmAWorksheet)
End Interface
