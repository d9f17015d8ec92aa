' Describes an Excel window: its WPF window state, native handle, owning instance and whether that
' instance was newly created. It also raises size-change events, releases the instance, and checks
' open workbooks by name.
Imports System.Windows

Public Interface IAmAExcelWindow
    Property WindowState As WindowState

    ReadOnly Property WindowHandle() As IntPtr

    ReadOnly Property ExcelInstance() As IAmAExcelInstance

    ReadOnly Property IsNewInstance() As Boolean

    Event WindowSizeChanged(ByVal sender As Object, ByVal e As ExcelWindowSizeChangedEventArgs)

    Sub ReleaseInstance()

    Function IsWorkBookOpen(ByVal name As String) As Boolean
End Interface
