Imports XL = Microsoft.Office.Interop.Excel

''' <summary>
''' Finds the row where the companion link writes next, in the active sheet of a new Excel stand-in.
''' </summary>
Public Class EmptyRowInWorksheetFinderTests

    <Fact>
    Public Sub FindsABlankRowInsideTheUsedRangeElseTheRowBelowIt()
        Dim factory As New KeptInstanceFactory()
        Dim worksheet = New Excel(factory).GetActiveBookAndSheet().Item2
        Dim sheet = CType(factory.App.ActiveSheet, XL.Worksheet)
        Dim finder As New EmptyRowInWorksheetFinder()
        Assert.Equal(1L, finder.GetFirstEmptyRowNumber(worksheet))

        ' Row 2 is blank in column A only; row 3 is blank throughout.
        sheet.Range("A1:B1").Value = New Object(,) {{"Name", "Dose"}}
        sheet.Range("B2").Value = 1.5
        sheet.Range("A4:B4").Value = New Object(,) {{"M4", 2.5}}
        Assert.Equal(3L, finder.GetFirstEmptyRowNumber(worksheet))

        sheet.Range("A3").Value = "M3"
        sheet.Range("A2").Value = "M2"
        Assert.Equal(5L, finder.GetFirstEmptyRowNumber(worksheet))
    End Sub
End Class
