' Builds a plain-text diagnostic report in three sections. The first holds machine, CPU, memory,
' culture and OS details. The second lists the .NET Framework directories, and the third the
' loaded assemblies; each section ends with a blank line. CPU details come from WMI, once through
' ManagementObjectSearcher and once through late-bound GetObject. Only the .NET section catches
' exceptions, so WMI or My.Computer failures reach the caller of GetSystemInfos.
Imports System.Globalization
Imports System.IO
Imports System.Management
Imports System.Reflection
Imports System.Text

Namespace Helpers
  Public Class SystemInfosHarvester
    Implements IHarvestSystemInfos

    Public Function GetSystemInfos() As String Implements IHarvestSystemInfos.GetSystemInfos
      Dim s As New StringBuilder()
      AppendSystemInfos(s)
      Return s.ToString()
    End Function

    Private Shared Sub AppendSystemInfos(s As StringBuilder)
      AppendGeneralInfos(s)
      AppendDotNetVersionInfo(s)
      AppendLoadedAssemblies(s)
    End Sub

    Private Shared Sub AppendGeneralInfos(s As StringBuilder)
      s.AppendLine("System Infos:")
      s.AppendLine("Name: " & My.Computer.Name)
      AppendCpuInfo(s)
      ' Bytes are divided twice by 1024 and printed with four decimals in invariant culture:
      ' 8589934592 bytes gives "8192.0000 MB".
      s.AppendLine("Total Memory (pysical): " & (My.Computer.Info.TotalPhysicalMemory / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
      s.AppendLine("Total Memory (virtual): " & (My.Computer.Info.TotalVirtualMemory / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
      s.AppendLine("Installed Culture: " & My.Computer.Info.InstalledUICulture.EnglishName)
      s.AppendLine("OS: " & My.Computer.Info.OSFullName)
      s.AppendLine("Platform: " & My.Computer.Info.OSPlatform)
      s.AppendLine("Version: " & My.Computer.Info.OSVersion)
      s.AppendLine("Current Culture: " & CultureInfo.CurrentCulture.EnglishName)
      s.AppendLine()
    End Sub

    Private Shared Sub AppendCpuInfo(s As StringBuilder)
      AppendCpuType(s)
      AppendCpuProcessorCount(s)
      AppendCoreCount(s)
      AppendLogicalProcessorCount(s)
      ' Blank line closes the CPU block inside the general section.
      s.AppendLine()
    End Sub

    Private Shared Sub AppendLogicalProcessorCount(s As StringBuilder)
      s.AppendLine("CPU Logical Processor Count: " & Environment.ProcessorCount)
    End Sub

    Private Shared Sub AppendCoreCount(stringBuilder As StringBuilder)
      Dim coreCount = 0
      ' NumberOfCores is summed over every processor instance, so two 4-core sockets report 8.
      Using objects = New ManagementObjectSearcher("Select * from Win32_Processor")
        For Each item As ManagementBaseObject In objects.Get
          ' Parsed with invariant culture so the result does not depend on the user's number
          ' format.
          coreCount += Integer.Parse(item("NumberOfCores").ToString(), CultureInfo.InvariantCulture)
        Next
      End Using
      stringBuilder.AppendLine("CPU Core Count: " & coreCount)
    End Sub

    Private Shared Sub AppendCpuProcessorCount(stringBuilder As StringBuilder)
      ' One line is written per returned instance of Win32_ComputerSystem.
      Using objectCollection = New ManagementObjectSearcher("Select * from Win32_ComputerSystem")
        For Each item As ManagementBaseObject In objectCollection.Get
          stringBuilder.AppendLine("CPU Processor Count: " & item("NumberOfProcessors"))
        Next
      End Using
    End Sub

    Private Shared Sub AppendCpuType(s As StringBuilder)
      s.AppendLine("CPU: ")
      ' Late-bound COM access, so member lookups on Object resolve at run time; each processor
      ' adds DeviceID, trimmed Name and MaxClockSpeed on one line.
      Dim objects As Object = GetObject("winmgmts:").InstancesOf("Win32_Processor")
      Dim item As Object
      For Each item In objects
        s.Append(item.DeviceID & " ")
        s.Append(Trim(item.Name) & " ")
        s.Append(item.MaxClockSpeed & " ")
      Next
      s.AppendLine()
    End Sub

    Private Shared Sub AppendDotNetVersionInfo(s As StringBuilder)
      Try
        s.AppendLine("Available Framework Versions:")
        ' Pattern "v?.*" matches folder names like "v4.0.30319"; only the folder name is printed.
        For Each dir As String In Directory.GetDirectories(GetDotNetPath(), "v?.*")
          s.AppendLine("32bit: " & Path.GetFileName(dir))
        Next
        ' Only the 64-bit folder is checked first; a missing 32-bit folder throws and lands in the
        ' catch below.
        If Directory.Exists(GetDotNet64Path()) Then
          For Each dir As String In Directory.GetDirectories(GetDotNet64Path(), "v?.*")
            s.AppendLine("64bit: " & Path.GetFileName(dir))
          Next
        End If
        s.AppendLine()
        s.AppendLine("Current Framework Version:")
        ' Environment.Version is the running runtime version, not a folder name.
        s.AppendLine(Environment.Version.ToString())
      Catch ex As Exception
        ' Lines appended before the failure stay in the report, followed by the exception text.
        s.Append("Error while evaluating .Net Version: " & ex.ToString())
      End Try
      s.AppendLine()
    End Sub

    Private Shared Function GetDotNetPath() As String
      Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "Microsoft.NET")
      Return Path.Combine(dir, "Framework")
    End Function

    Private Shared Function GetDotNet64Path() As String
      ' Appends "64" to the path, giving ...\Microsoft.NET\Framework64.
      Return GetDotNetPath() & "64"
    End Function

    Private Shared Sub AppendLoadedAssemblies(s As StringBuilder)
      s.AppendLine("Loaded Assemblies: ")
      For Each assembly As Assembly In AppDomain.CurrentDomain.GetAssemblies
        s.AppendLine(assembly.FullName)
      Next
      s.AppendLine()
    End Sub
  End Class
End Namespace
