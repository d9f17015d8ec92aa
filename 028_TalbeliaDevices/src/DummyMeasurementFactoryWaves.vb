' Turns embedded text resources into sample waves for the dummy measurements. GetData reads one
' number per line from a resource located by GetResourceStream. Each wave function then packs
' those samples into a WaveData and a ValueOfWave with 3 significant digits and the wave's unit.
' The Abschmierer pair passes 0.00015 as the third WaveData argument and the Long pair passes
' 0.0001.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports System.IO
Imports System.Globalization
Imports Obdedex.MeasurementFramework

Public NotInheritable Class DummyMeasurementFactoryWaves

  ''' <summary>Reads an embedded resource stream containing samples of a wave back from file.</summary>
  ''' <returns>The samples of the wave as float array</returns>
  Public Shared Function GetData(fileName As String) As Single()
    ' Blank or whitespace names are rejected before any resource lookup is made.
    If String.IsNullOrWhiteSpace(fileName) Then Throw New ArgumentNullException("fileName")
    Dim array As New List(Of Single)
    ' If no resource has the composed name, the stream is Nothing and the StreamReader constructor
    ' throws ArgumentNullException.
    Dim stream = GetResourceStream(fileName)
    Using reader As New StreamReader(stream)
      While Not reader.EndOfStream
        Dim allText = reader.ReadLine()
        ' Lines are trimmed and blank ones skipped. Every other line must parse as a number with a
        ' dot as the decimal separator under the invariant culture, or Single.Parse throws
        ' FormatException.
        allText = allText.Trim()
        If Not String.IsNullOrWhiteSpace(allText) Then
          Dim value = 
          Single.Parse(allText, CultureInfo.InvariantCulture)
          array.Add(value)
        End If
      End While
    End Using
    Return array.ToArray()
  End Function

  Private Shared Function GetResourceStream(embeddedFileName As String) As Stream
    ' Resources are looked up in the assembly of the method that called GetResourceStream.
    Dim assembly = System.Reflection.Assembly.GetCallingAssembly()
    ' The resource name must equal this class's namespace, a dot and the file name exactly, for
    ' example "Talbelia.Devices.DummyMeasurementFactoryWavesLong1_content.txt".
    Return assembly.GetManifestResourceStream(GetType(DummyMeasurementFactoryWaves).Namespace & "." & embeddedFileName)
  End Function

  Friend Shared Function GetDoseRateWave_kVAbschmierer() As ValueOfWave
    Dim wave As New ValueOfWave(3, StandardUnits.Gray)
    Dim array = GetData("DummyMeasurementFactoryWaves_content_DoseRateWave_Abschmierer.txt")
    Dim data = New WaveData(array, 0, 0.00015)
    wave.SetData(data)
    Return wave
  End Function

  Friend Shared Function GetkVWave_kVAbschmierer() As ValueOfWave
    Dim wave As New ValueOfWave(3, New AtomUnit("Volt", "V"))
    Dim array = GetData("DummyMeasurementFactoryWaves_content_kVWave_Abschmierer.txt")
    Dim data = New WaveData(array, 0, 0.00015)
    wave.SetData(data)
    Return wave
  End Function

  Friend Shared Function GetDoseRateWave_Long() As ValueOfWave
    Dim wave As New ValueOfWave(3, StandardUnits.Gray)
    Dim array = GetData("DummyMeasurementFactoryWavesLong1_content.txt")
    Dim data = New WaveData(array, 0, 0.0001)
    wave.SetData(data)
    Return wave
  End Function

  Friend Shared Function GetkVWave_Long() As ValueOfWave
    Dim wave As New ValueOfWave(3, StandardUnits.Volt)
    Dim array = GetData("DummyMeasurementFactoryWavesLong2_content.txt")
    Dim data = New WaveData(array.ToArray(), 0, 0.0001)
    wave.SetData(data)
    Return wave
  End Function
End Class
