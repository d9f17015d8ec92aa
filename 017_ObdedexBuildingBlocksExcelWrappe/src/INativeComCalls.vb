' Abstracts the ole32 calls that fetch the running object table and create a bind context.
Imports System.Runtime.InteropServices

Public Interface INativeComCalls
    Function GetRunningObjectTable() As ComTypes.IRunningObjectTable
    Function GetBindInfo() As ComTypes.IBindCtx
End Interface
