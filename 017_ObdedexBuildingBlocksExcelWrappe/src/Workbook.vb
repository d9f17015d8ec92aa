' Wraps a native workbook. Its name is read from the native object, and equality and hashing
' delegate to the native COM reference. Worksheets builds fresh Worksheet wrappers for each entry
' of Sheets that is a worksheet.
Imports Microsoft.Office.Interop.Excel
Imports System.Collections.ObjectModel

Public Class Workbook
    Inherits NamedElement
    Implements IAmAWorkbook

    Private ReadOnly _nativeWorkbook As Microsoft.Office.Interop.Excel.Workbook

    Friend Sub New(nativeWorkbook As Microsoft.Office.Interop.Excel.Workbook)
        _nativeWorkbook = nativeWorkbook
    End Sub

    Public Overloads Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, Workbook)
        If other Is Nothing Then
            Return False
        End If

        Return _nativeWorkbook.Equals(other._nativeWorkbook)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _nativeWorkbook.GetHashCode()
    End Function

    Protected Overrides Function GetName() As String
        Return _nativeWorkbook.Name
    End Function

    Public ReadOnly Property Worksheets As IReadOnlyCollection(Of IAmAWorksheet) Implements IAmAWorkbook.Worksheets
        Get
            Dim sheets As List(Of IAmAWorksheet) = New List(Of IAmAWorksheet)()
            ' Sheets can also hold chart sheets. TryCast skips anything that is not a worksheet,
            ' so the result can be shorter than Sheets.Count.
            For Each sheet As Object In _nativeWorkbook.Sheets
                Dim targetWorksheet As Microsoft.Office.Interop.Excel.Worksheet = TryCast(sheet, Microsoft.Office.Interop.Excel.Worksheet)

                If targetWorksheet IsNot Nothing Then
                    sheets.Add(New Worksheet(targetWorksheet))
                End If
            Next

            ' A new list is built on every read, so each caller receives its own snapshot.
            Return New ReadOnlyCollection(Of IAmAWorksheet)(sheets)
        End Get
    End Property
End Class
