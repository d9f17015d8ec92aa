''' <summary>
''' Exposes a running Excel application object and whether its active window is set, and lets a
''' caller activate that window.
''' </summary>
Public Interface IAmAExcelInstance
    ReadOnly Property App() As Object

    ReadOnly Property ActiveWindowIsSet() As Boolean

    Sub ActivateActiveWindow()
End Interface
