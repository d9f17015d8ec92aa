''' <summary> Allows to pass Integers as event arguments.</summary>
''' <remarks></remarks>
Public Class IntegerEventChangedArgs
    Inherits EventArgs
    ''' <summary>
    ''' Value has a public setter, so it can change after construction.
    ''' </summary>
    Property Value As Integer
    Sub New(ByVal value As Integer)
        Me.Value = value
    End Sub
End Class
