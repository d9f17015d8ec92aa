' Finds Excel instances already running by walking the COM Running Object Table: each registered
' moniker is bound to its object, objects that are Excel workbooks are kept, and each workbook's
' owning Application is wrapped as an ExcelInstance. The base class then picks a responsive one or
' falls back to the NewExcelInstanceFactory passed in. Native calls for the table and bind context
' go through INativeComCalls, and the table and its enumerator are released in Finally, even when
' an exception escapes.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports Obdedex.LogWrapper
Imports [ME] = Microsoft.Office.Interop.Excel

Public Class RunningExcelInstanceFactory
    Inherits RunningExcelInstanceFactoryBase

    Private ReadOnly _native As INativeComCalls
    Private Shared ReadOnly Log As Logger = New Logger(GetType(RunningExcelInstanceFactory).FullName)

    Public Sub New()
        MyBase.New(New NewExcelInstanceFactory(""))
        _native = New NativeMethods()
    End Sub

    Public Sub New(ByVal newExcelFactory As NewExcelInstanceFactory)
        MyBase.New(newExcelFactory)
        _native = New NativeMethods()
    End Sub

    Protected Overrides Function FetchRunningExcelInstances() As IEnumerable(Of IAmAExcelInstance)
        Dim openServers As IList(Of Object) = GetComInstanceList()
        Dim instances As New List(Of ExcelInstance)
        ' Only workbooks count; other COM objects in the table are skipped, and two workbooks of
        ' one Excel process yield two wrappers around the same Application.
        For Each comObject In openServers
            Dim workBook As [ME].Workbook = TryCast(comObject, [ME].Workbook)
            If workBook IsNot Nothing Then
                'Because ME.{object} is named the same as our Wrapper class
                instances.Add(New ExcelInstance(workBook.Application))
            End If
        Next

        Return instances
    End Function

    Private Function GetComInstanceList() As List(Of Object)
        Dim monikerTable As IEnumMoniker = Nothing
        Dim runningObjectTable As IRunningObjectTable = Nothing
        Dim openInstances As New List(Of Object)

        Try
            monikerTable = GetMonikerList(runningObjectTable)

            ' Get table of COM object referenceS
            Dim monikers(0) As IMoniker
            Dim pointerToFetch As IntPtr = IntPtr.Zero

            ' Next returns 0 while it still fetched a moniker; any other code ends the loop.
            While monikerTable.Next(1, monikers, pointerToFetch) = 0
                ' When no bind context can be obtained, this moniker is skipped instead of
                ' aborting the scan.
                Dim bindInfo As IBindCtx = GetBindInfo()
                If bindInfo IsNot Nothing Then
                    ' A failing GetObject throws ExcelWrapperException, which ends the whole
                    ' enumeration.
                    openInstances.Add(GetComInstance(runningObjectTable, monikers(0)))
                End If
            End While
        Catch exception As Exception
            ' If we have any exceptions, throw them again.
            Throw
        Finally
            ' Release COM objects)
            If runningObjectTable IsNot Nothing Then Marshal.ReleaseComObject(runningObjectTable)
            If monikerTable IsNot Nothing Then Marshal.ReleaseComObject(monikerTable)
        End Try

        Return openInstances
    End Function

    ''' <summary>
    ''' The table comes back through ByRef so GetComInstanceList can release it along with the
    ''' enumerator.
    ''' </summary>
    Private Function GetMonikerList(ByRef runningObjectTable As IRunningObjectTable) As IEnumMoniker
        Dim monikerTable As IEnumMoniker = Nothing
        ' Get table of COM object references, and all their monikers.
        runningObjectTable = _native.GetRunningObjectTable()

        If runningObjectTable IsNot Nothing Then
            runningObjectTable.EnumRunning(monikerTable)
            ' Reset places the enumerator at the first moniker before the caller's Next loop.
            monikerTable.Reset()
        End If

        Return monikerTable
    End Function

    ''' <summary>
    ''' Failures are logged as warnings and yield Nothing, which tells the caller to skip the
    ''' moniker.
    ''' </summary>
    Private Function GetBindInfo() As IBindCtx
        Dim bindInfo As IBindCtx = Nothing
        Try
            bindInfo = _native.GetBindInfo()
        Catch exception As Exception
            Log.Warn("Could not get bind info.", exception)
        End Try
        Return bindInfo
    End Function

    Private Shared Function GetComInstance(ByVal runningObjectTable As IRunningObjectTable, ByVal moniker As IMoniker) As Object
        Dim instance As Object = Nothing
        ' GetObject reports failure as an HRESULT instead of throwing; any nonzero code is logged
        ' as fatal and raised as ExcelWrapperException with the code in its message.
        Dim errorCode As Integer = runningObjectTable.GetObject(moniker, instance)
        If errorCode <> 0 Then
            Dim message As String = String.Format("Error HRESULT returned while getting COM Instance: {0}.", errorCode)
            Log.Fatal(message)
            Throw New ExcelWrapperException(message)
        End If
        Return instance
    End Function
End Class
