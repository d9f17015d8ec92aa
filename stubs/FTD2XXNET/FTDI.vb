' Stand-in for FTDI's managed wrapper FTD2XX_NET (class FTDI), which wraps the FTDI D2XX driver
' (ftd2xx.dll, Windows only) and is not to be had here. This machine has no D2XX driver, so it
' finds no FTDI devices: the device count is 0 and the device list stays empty.

''' <summary>
''' The D2XX driver's device queries, as far as the callers use them.
''' </summary>
Public Class FTDI

    ''' <summary>The driver's status codes.</summary>
    Public Enum FT_STATUS
        FT_OK = 0
        FT_INVALID_HANDLE
        FT_DEVICE_NOT_FOUND
        FT_DEVICE_NOT_OPENED
        FT_IO_ERROR
        FT_INSUFFICIENT_RESOURCES
        FT_INVALID_PARAMETER
        FT_INVALID_BAUD_RATE
        FT_DEVICE_NOT_OPENED_FOR_ERASE
        FT_DEVICE_NOT_OPENED_FOR_WRITE
        FT_FAILED_TO_WRITE_DEVICE
        FT_EEPROM_READ_FAILED
        FT_EEPROM_WRITE_FAILED
        FT_EEPROM_ERASE_FAILED
        FT_EEPROM_NOT_PRESENT
        FT_EEPROM_NOT_PROGRAMMED
        FT_INVALID_ARGS
        FT_OTHER_ERROR
    End Enum

    ''' <summary>The flags of a device list entry.</summary>
    Public Class FT_FLAGS
        Public Const FT_FLAGS_OPENED As UInteger = 1
        Public Const FT_FLAGS_HISPEED As UInteger = 2
    End Class

    ''' <summary>One entry of the driver's device list.</summary>
    Public Class FT_DEVICE_INFO_NODE
        Public Flags As UInteger
        Public Type As UInteger
        Public ID As UInteger
        Public LocId As UInteger
        Public SerialNumber As String
        Public Description As String
        Public ftHandle As IntPtr
    End Class

    ''' <summary>Counts the FTDI devices attached to this machine: none.</summary>
    Public Function GetNumberOfDevices(ByRef devcount As UInteger) As FT_STATUS
        devcount = 0
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>Fills the list with the attached devices: there are none, so it is left as given.</summary>
    Public Function GetDeviceList(devicelist As FT_DEVICE_INFO_NODE()) As FT_STATUS
        Return FT_STATUS.FT_OK
    End Function

End Class
