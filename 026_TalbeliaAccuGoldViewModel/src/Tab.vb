''' <summary>
''' Three tabs with explicit values 0, 1 and 2, which keep each member's integer value fixed if
''' members are reordered.
''' </summary>
Public Enum Tab
   Measure = 0
   List = 1
   Wave = 2
End Enum
