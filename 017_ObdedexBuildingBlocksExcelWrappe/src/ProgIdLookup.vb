Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Finds the class registered under a ProgID. Where COM activation is missing (Mono throws
''' NotImplementedException), the class carrying that ProgId attribute in this assembly's
''' references answers instead.
''' </summary>
Friend Module ProgIdLookup
    Friend Function GetTypeFromProgID(progId As String) As Type
        Try
            Return Type.GetTypeFromProgID(progId)
        Catch ex As NotImplementedException
            Return GetTypeCarryingProgId(progId)
        End Try
    End Function

    Private Function GetTypeCarryingProgId(progId As String) As Type
        For Each reference In GetType(ProgIdLookup).Assembly.GetReferencedAssemblies()
            Dim referencedAssembly As Assembly
            Try
                referencedAssembly = Assembly.Load(reference)
            Catch ex As IO.FileNotFoundException
                Continue For
            End Try
            For Each candidate In referencedAssembly.GetExportedTypes()
                Dim attribute = candidate.GetCustomAttribute(Of ProgIdAttribute)()
                If attribute IsNot Nothing AndAlso attribute.Value = progId Then Return candidate
            Next
        Next
        Return Nothing
    End Function
End Module
