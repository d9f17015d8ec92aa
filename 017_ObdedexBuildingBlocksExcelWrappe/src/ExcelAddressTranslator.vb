''' <summary>
''' Provide Translation for Excel Style Address
''' </summary>
Public NotInheritable Class ExcelAddressTranslator

  Private Sub New()
  End Sub

  ''' <param name="xColumn">The x column to xlate to column character.</param>
  ''' <param name="yRow">The y row.</param>
  ''' <returns>
  ''' The string representing the address. Exemple:
  ''' Translate(2, 3) return "B3".
  ''' </returns>
  Public Shared Function Translate(xColumn As Integer, yRow As Integer) As String
    ' Column and row are 1-based; zero or a negative value throws instead of returning an address.
    If xColumn <= 0 OrElse yRow <= 0 Then Throw New IndexOutOfRangeException()

    Dim value As Integer = xColumn
    Dim column As String = ""

    While value > 0
      ' Bijective base 26 with digits A to Z and no zero digit, so 26 is "Z" and 27 is "AA".
      Dim remainder = (value - 1) Mod 26
      column = String.Concat(Convert.ToChar(AscW("A"c) + remainder).ToString(), column)
      ' value minus remainder is one more than a multiple of 26, and the Integer conversion rounds
      ' off the extra 1/26. For 28: remainder 1 gives "B", then 27/26 becomes 1, which gives "A",
      ' so the result is "AB".
      value = CType((value - remainder) / 26, Integer)
    End While

    Return column & yRow.ToString()
  End Function


  ''' <summary>
  ''' Convert an address as a Column Character uName to a Long value.
  ''' </summary>
  ''' <param name="columnCharacter">The column character.</param>
  ''' <returns></returns>
  Public Shared Function Translate(columnCharacter As String) As Long
    ' Null, empty or blank input maps to 0, which no real column has.
    If String.IsNullOrWhiteSpace(columnCharacter) Then Return 0

    Dim value As Long
    Dim result As Long
    Dim c As String
    Dim i As Integer

    columnCharacter = columnCharacter.ToLowerInvariant()
    columnCharacter = columnCharacter.Trim()
    For i = 0 To columnCharacter.Length - 1
      c = columnCharacter(i)
      ' After lower-casing, "a" (&H61) becomes 1. For "AB": 1*26+2 = 28.
      value = AscW(c) - &H60
      result = result * 26
      result = result + value
    Next i

    Return result
  End Function


End Class
