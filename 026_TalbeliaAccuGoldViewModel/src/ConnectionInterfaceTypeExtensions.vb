''' <summary>
''' Maps each ConnectionInterfaceType to a fixed display label, and tests a given string against
''' that same label, so the strings in the two Select blocks must stay identical for MatchesLabel to
''' agree with GetLabel. For example, USBSerial yields "USB T3", and MatchesLabel(USBSerial, "USB
''' T3") is True. Undefined has an empty Case branch, so GetLabel returns an empty string for it and
''' MatchesLabel returns False rather than throwing. Any enum value not listed here reaches Case
''' Else and raises NotImplementedException.
''' </summary>
Public Module ConnectionInterfaceTypeExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLabel([this] As ConnectionInterfaceType) As String
        Dim label As String = String.Empty

        Select Case [this]
            Case ConnectionInterfaceType.WifiAccessPoint
                label = "Wi-Fi"
            Case ConnectionInterfaceType.API
                label = "API Server"
            Case ConnectionInterfaceType.USB
                label = "USB"
            Case ConnectionInterfaceType.Replay
                label = "USB RawReplay"
            Case ConnectionInterfaceType.Reanalyze
                label = "USB RawReanalyze"
            Case ConnectionInterfaceType.USBSerial
                label = "USB T3"
            Case ConnectionInterfaceType.Undefined
            Case Else
                Throw New NotImplementedException
        End Select

        Return label
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function MatchesLabel([this] As ConnectionInterfaceType, label As String) As Boolean

        Dim result As Boolean = False

        Select Case [this]
            Case ConnectionInterfaceType.WifiAccessPoint
                result = (label = "Wi-Fi")
            Case ConnectionInterfaceType.API
                result = (label = "API Server")
            Case ConnectionInterfaceType.USB
                result = (label = "USB")
            Case ConnectionInterfaceType.Replay
                result = (label = "USB RawReplay")
            Case ConnectionInterfaceType.Reanalyze
                result = (label = "USB RawReanalyze")
            Case ConnectionInterfaceType.USBSerial
                result = (label = "USB T3")
            Case ConnectionInterfaceType.Undefined
            Case Else
                Throw New NotImplementedException
        End Select

        Return result
    End Function
End Module
