' Wraps two ole32 P/Invoke calls behind INativeComCalls. One fetches the COM running object table
' and the other creates a bind context, both through ByRef out parameters. The table lookup hands
' back Nothing when the call reports a nonzero HRESULT, while the bind-context call returns
' whatever value it received without checking the status.
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.InteropServices

<ExcludeFromCodeCoverage()>
Friend Class NativeMethods
    Implements INativeComCalls

    <DllImport("ole32.dll")>
    Private Shared Function GetRunningObjectTable(ByVal reserved As UInt32, ByRef pprot As System.Runtime.InteropServices.ComTypes.IRunningObjectTable) As Integer
    End Function

    <DllImport("ole32.dll")>
    Private Shared Function CreateBindCtx(ByVal reserved As UInt32, ByRef pctx As System.Runtime.InteropServices.Comtypes.IBindCtx) As Integer
    End Function

    Friend Sub New()
    End Sub

    Friend Function GetRunningObjectTable() As System.Runtime.InteropServices.ComTypes.IRunningObjectTable Implements INativeComCalls.GetRunningObjectTable
        Dim _objRot As System.Runtime.InteropServices.ComTypes.IRunningObjectTable = Nothing

        ' A nonzero HRESULT means failure, and the out value is discarded so callers only need to
        ' test for Nothing.
        Dim retVal As Integer = GetRunningObjectTable(0UI, _objRot)
        If retVal <> 0 Then
            _objRot = Nothing
        End If

        Return _objRot
    End Function

    Friend Function GetBindInfo() As System.Runtime.InteropServices.ComTypes.IBindCtx Implements INativeComCalls.GetBindInfo
        Dim bindInfo As System.Runtime.InteropServices.ComTypes.IBindCtx = Nothing
        ' The status code is not inspected; the caller gets whatever context the call wrote.
        CreateBindCtx(0UI, bindInfo)
        Return bindInfo
    End Function

    Private Structure RECT
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32

        Public Sub New(ByVal _left As Int32, ByVal _top As Int32, ByVal _right As Int32, ByVal _bottom As Int32)
            Left = _left
            Top = _top
            Right = _right
            Bottom = _bottom
        End Sub
    End Structure
End Class
