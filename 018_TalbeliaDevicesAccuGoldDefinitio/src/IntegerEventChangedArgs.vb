Namespace Global.Talbelia.Devices

    ''' <summary> Allows to pass Integers as event arguments.</summary>
    ''' <remarks>
    ''' Declared here, in the namespace its users name, because 018's IDigitizer raises it and 018
    ''' cannot reference 028 (028 references 018); 028 builds this one instead of its own copy.
    ''' </remarks>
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

End Namespace
