' Declares native entry points in agHost.dll that the managed code calls through P/Invoke.
' init_com gets the handle variable by reference, and close_com, StartRead, StopRead, Run,
' CmndState and GetFlashCal take that same variable by reference. The numeric arrays passed ByVal
' are blittable, so the marshaler pins them and passes a pointer to their data. Anything the
' native side writes into them is seen by the caller after the call returns.
Imports System.Runtime.InteropServices

Public Class NativeMethods

    ''' <summary>
    ''' The private constructor blocks instances, because every member is Shared and only reached
    ''' through the class name.
    ''' </summary>
    Private Sub New()
        
    End Sub

    ''' <summary>
    ''' The empty body is never run; DllImport binds the call to the native Restart export.
    ''' SetLastError lets Marshal.GetLastWin32Error read the native error code right after the call.
    ''' </summary>
    <DllImport("agHost.dll", EntryPoint:="Restart", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Sub Restart(ByVal protocolParameters As DigitizerProtocol, _
                              ByVal digitizerSettings As DigitizerSettings, _
                              ByVal cal As Byte(,), ByVal digitizerMonitor As DigitizerSensorStates, _
                              ByVal kVCalibration As Double(,), ByVal buf As Single(,), ByVal blockAverages As Double(,))
    End Sub
    
    ''' <summary>
    ''' The start and stop indices are ByRef so the native code can report the range it used back to
    ''' the caller.
    ''' </summary>
    <DllImport("agHost.dll", EntryPoint:="Accumulate", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function Accumulate(ByRef doseStartIndex As Integer, ByRef doseStopIndex As Integer,  ByVal acc As Double()) As Integer
                
    End Function
    
    <DllImport("agHost.dll", EntryPoint:="kVcalc", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function kVcalc(ByRef startIndex As Integer,  ByRef stopIndex As Integer,  ByVal kvResults As kVResults) As Integer
        
    End Function
    
    <DllImport("agHost.dll", EntryPoint:="FFTkVp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function FFTkVp(ByRef startIndex As Integer, ByRef stopIndex As Integer, ByVal spectrum As Single(,), ByVal fftkVResults As FFTkVResults) As Integer

    End Function
               
    
    ''' <summary>
    ''' ftdiHandle is ByRef so the handle set here can be stored in the caller's variable and passed
    ''' to the other calls.
    ''' </summary>
    <DllImport("agHost.dll", EntryPoint:="init_com", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function init_com(ByVal protocolParameters As DigitizerProtocol, ByRef ftdiHandle As Integer, ByVal thresholds As Double(,), ByVal zeroAcc As Double(), ByVal realTimeOutputs As Double(), ByVal digitizerSettings As DigitizerSettings, ByVal cal As Byte(,), ByVal digitizerMonitor As DigitizerSensorStates, ByVal kVCalibration As Double(,)) As Integer

    End Function
    
    <DllImport("agHost.dll", EntryPoint:="close_com", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function close_com(ByRef ftdiHandle As Integer) As Integer

    End Function
    
    <DllImport("agHost.dll", EntryPoint:="StartRead", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function StartRead(ByRef ftdiHandle As Integer, ByVal buf As Single(,), ByVal blockAverages As Double(,)) As Integer

    End Function
    
    ''' <summary>
    ''' delay is passed through as a plain Integer; its unit is set by the native side.
    ''' </summary>
    <DllImport("agHost.dll", EntryPoint:="StopRead", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function StopRead(ByRef ftdiHandle As Integer, ByVal delay As Integer) As Integer

    End Function
    
    <DllImport("agHost.dll", EntryPoint:="Run", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function Run(ByRef ftdiHandle As Integer, ByVal runInfo As Integer()) As Integer

    End Function
    
    <DllImport("agHost.dll", EntryPoint:="CmndState", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function CmndState(ByRef ftdiHandle As Integer, ByVal runInfo As Integer()) As Integer

    End Function
    
    ''' <summary>
    ''' The Short() buffer is pinned and filled in place, so the caller must size it before the
    ''' call.
    ''' </summary>
    <DllImport("agHost.dll", EntryPoint:="GetFlashCal", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function GetFlashCal(ByRef ftdiHandle As Integer, ByVal v As Short()) As Integer

    End Function
       
    
End Class
