' Wraps a native worksheet and exposes it through IAmAWorksheet. Every GetRange overload funnels
' into the private string form. CellAddress endpoints are translated to address strings, two
' endpoints are joined with a colon, and the native range is wrapped in a Range(Of T). The untyped
' overloads use Object(,) as T. Equality and hashing combine the parent workbook with the sheet
' name, and COM failures map to not-equal or a fixed hash.
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Public Class Worksheet
    Inherits NamedElement
    Implements IAmAWorksheet
    Private ReadOnly _worksheet As Microsoft.Office.Interop.Excel.Worksheet

    Friend ReadOnly Property NativeWorksheet As Microsoft.Office.Interop.Excel.Worksheet
        Get
            Return _worksheet
        End Get
    End Property

    Friend Sub New(worksheet As Microsoft.Office.Interop.Excel.Worksheet)
        _worksheet = worksheet
    End Sub

    Public Function IsProtected() As Boolean Implements IAmAWorksheet.IsProtected
        ' Content protection, user-interface-only protection or drawing-object protection each
        ' count. VB's non-short-circuit Or evaluates all three.
        Return _worksheet.ProtectContents Or _worksheet.ProtectionMode Or _worksheet.ProtectDrawingObjects
    End Function

    Public Function GetColumnCapacity() As Integer Implements IAmAWorksheet.GetColumnCapacity
        ' Counts the sheet's full grid of columns, not the used area.
        Return _worksheet.Columns.Count
    End Function

    Public Function GetRowCapacity() As Integer Implements IAmAWorksheet.GetRowCapacity
        ' Likewise the full row count of the sheet, which WaveExporter treats as its row budget.
        Return _worksheet.Rows.Count
    End Function

    Public Function GetRange(startCell As String, endCell As String) As IAmARange Implements IAmAWorksheet.GetRange
        Return GetRange(Of Object(,))(startCell, endCell)
    End Function

    Public Function GetRange(Of T)(startCell As String, endCell As String) As IAmARange(Of T) Implements IAmAWorksheet.GetRange
        Dim rangeAddress As String = startCell & ":" & endCell
        Return GetRange(Of T)(rangeAddress)
    End Function

    Protected Overrides Function GetName() As String
        Return _worksheet.Name
    End Function

    Private Function GetRange(Of T)(rangeAddress As String) As IAmARange(Of T)
        Return New Range(Of T)(_worksheet.Range(rangeAddress))
    End Function

    Public Function GetRange(startCell As CellAddress, endCell As CellAddress) As IAmARange Implements IAmAWorksheet.GetRange
        If startCell Is Nothing Then
            Throw New ArgumentNullException("startCell")
        End If

        If endCell Is Nothing Then
            Throw New ArgumentNullException("endCell")
        End If

        Dim targetStartCell = ExcelAddressTranslator.Translate(startCell.Item1, startCell.Item2)
        Dim targetEndCell = ExcelAddressTranslator.Translate(endCell.Item1, endCell.Item2)

        Return GetRange(targetStartCell, targetEndCell)
    End Function

    Public Function GetRange(Of T)(startCell As CellAddress) As IAmARange(Of T) Implements IAmAWorksheet.GetRange
        If startCell Is Nothing Then
            Throw New ArgumentNullException("startCell")
        End If

        Dim targetStartCell = ExcelAddressTranslator.Translate(startCell.Item1, startCell.Item2)

        ' A single address without a colon yields a one-cell range.
        Return GetRange(Of T)(targetStartCell)
    End Function

    Public Sub Activate() Implements IAmAWorksheet.Activate
        _worksheet.Activate()
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, Worksheet)

        If other Is Nothing Then
            Return False
        End If

        ' Parents are compared first, so equally named sheets in different workbooks are not
        ' equal.
        Return ParentsAreEqual(other) AndAlso _worksheet.Name.Equals(other._worksheet.Name)
    End Function

    Private Function ParentsAreEqual(other As Worksheet) As Boolean
        Try
            Return _worksheet.Parent.Equals(other._worksheet.Parent)
        Catch ex As COMException
            ' Exceptions must not lead to unwanted behaviour in tests or production code
            Return False
        End Try
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Exceptions must not lead to unwanted behaviour in tests or production code
        Try
            Return _worksheet.Parent.GetHashCode() Xor _worksheet.Name.GetHashCode()
        Catch ex As COMException
            ' A fixed value stays consistent with Equals, which also treats COM failures as not
            ' equal.
            Return 42
        End Try
    End Function
End Class
