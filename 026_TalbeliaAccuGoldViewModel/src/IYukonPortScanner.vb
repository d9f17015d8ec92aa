''' ----------------------------------------------------------------------------------------------------------
''' <summary>
''' Detects Klondike devices. Keeps track of which local ports were already tested.
''' </summary>
''' ----------------------------------------------------------------------------------------------------------
Public Interface IYukonPortScanner
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Current logical port number that is tested active Klondike device
    ''' </summary>
    ''' <value>Port number value</value>
    ''' <returns>Port number value</returns>
    ''' ----------------------------------------------------------------------------------------------------------
    ReadOnly Property CurrentPort As Integer
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' New local port is tested for Klondike device.
    ''' </summary>
    ''' <returns>Free port number</returns>
    ''' ----------------------------------------------------------------------------------------------------------
    Function ScanNextFreePort() As Integer
End Interface
