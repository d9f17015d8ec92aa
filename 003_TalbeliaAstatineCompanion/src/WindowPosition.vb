''' <summary>
''' A window's bounds in screen pixels.
''' </summary>
Public Class WindowPosition
    ''' <summary>
    ''' Set only by the constructor. Width and Height are sizes, so the right edge is Left plus
    ''' Width.
    ''' </summary>
    Public ReadOnly Property Left As Integer
    Public ReadOnly Property Top As Integer
    Public ReadOnly Property Width As Integer
    Public ReadOnly Property Height As Integer

    Public Sub New(left As Integer, top As Integer, width As Integer, height As Integer)
        Me.Left = left
        Me.Top = top
        Me.Width = width
        Me.Height = height
    End Sub
End Class
