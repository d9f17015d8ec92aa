' Declares the entry points of the native AgHost library that the managed digitizer code calls
' through Visual Basic Declare statements. The connection-level calls (init_com, close_com,
' StartRead, StopRead, Run, CmndState, GetFlashCal) each take an integer handle ByRef, which lets
' the library write a value back to the caller. The processing calls (Restart, Accumulate, Dbuf,
' kVcalc, FFTkVp) exchange arrays, sample index ranges and result objects, and all but Restart
' return an Integer.
Option Explicit On
Imports System.Runtime.InteropServices
Imports Talbelia.Devices.AccuGold.Definitions


Namespace Digitizer
''' <summary>
''' This class does the "interop", that is bridge assembly between managed .Net code and the unmanaged AgHost library.
''' </summary>
Public NotInheritable Class NativeMethods
  ''' <summary>
  ''' The private constructor stops instances from being created; Declare members are implicitly
  ''' Shared, so callers use the class name.
  ''' </summary>
  Private Sub New()
  End Sub

  Friend Declare Sub Restart Lib "AgHost.dll" _
      (ByVal protocolParameters As DigitizerProtocol,
       ByVal digitizerSettings As DigitizerSettings,
       ByVal cal As Byte(,),
       ByVal digitizerMonitor As DigitizerSensorStates,
       ByVal kVCalibration As Double(,),
       ByVal buf As Single(,),
       ByVal blockAverages As Double(,))


  ''' <summary>
  ''' Start and stop indices are ByRef, so any values the library writes to them reach the caller.
  ''' </summary>
  Friend Declare Function Accumulate Lib "AgHost.dll" _
      (ByRef doseStartIndex As Integer, ByRef doseStopIndex As Integer, ByVal accumulationResults As AccumulationResults) As Integer


  ''' <summary>
  ''' Unlike Accumulate, the dose indices here are ByVal, so the caller never sees changes the
  ''' library makes to them.
  ''' </summary>
  Friend Declare Function Dbuf Lib "AgHost.dll" _
     (ByVal doseStartIndex As Integer, ByVal doseStopIndex As Integer, ByVal dbufResults As DbufResults) As Integer
  Friend Declare Function kVcalc Lib "AgHost.dll" _
    (ByRef startIndex As Integer, ByRef stopIndex As Integer, ByVal kvResults As KVResults) As Integer

  ''' <summary>
  ''' Besides the index range, this call takes a two-dimensional Single spectrum array and a result
  ''' object.
  ''' </summary>
  Friend Declare Function FFTkVp Lib "AgHost.dll" _
    (ByRef startIndex As Integer, ByRef stopIndex As Integer, ByVal spectrum As Single(,), ByVal fftkVResults As FFTkVResults) As Integer

  ''' <summary>
  ''' The handle is ByRef so a value the library assigns is returned to the caller, who passes it on
  ''' to the other handle-taking calls.
  ''' </summary>
  Friend Declare Function init_com Lib "AgHost.dll" _
      (ByVal protocolParameters As DigitizerProtocol,
       ByRef ftdiHandle As Integer,
       ByVal thresholds As Double(,),
       ByVal zeroAcc As Double(),
       ByVal realTimeOutputs As Double(),
       ByVal digitizerSettings As DigitizerSettings,
       ByVal cal As Byte(,),
       ByVal digitizerMonitor As DigitizerSensorStates,
       ByVal kVCalibration As Double(,)) As Integer

  Friend Declare Function close_com Lib "AgHost.dll" _
    (ByRef ftdiHandle As Integer) As Integer

  Friend Declare Function StartRead Lib "AgHost.dll" _
    (ByRef ftdiHandle As Integer, ByVal buf As Single(,), ByVal blockAverages As Double(,)) As Integer

  ''' <summary>
  ''' The delay is passed straight through to the library; this code gives it no unit or range.
  ''' </summary>
  Friend Declare Function StopRead Lib "AgHost.dll" _
    (ByRef ftdiHandle As Integer, ByVal delay As Integer) As Integer

  Friend Declare Function Run Lib "AgHost.dll" _
    (ByRef ftdiHandle As Integer, ByVal runInfo As Integer()) As Integer


  Friend Declare Function CmndState Lib "AgHost.dll" _
    (ByRef ftdiHandle As Integer, ByVal runInfo As Integer()) As Integer

  Friend Declare Function GetFlashCal Lib "AgHost.dll" _
    (ByRef ftdiHandle As Integer, ByVal v As Int16()) As Integer

End Class
End Namespace
