' Declares the native window operations that read and set window geometry, by handle or by WPF
' window, plus the display scaling factor.
Imports System.Windows
Imports System.Drawing

Public Interface INativeWindowCalls
    Function GetCurrentWorkingAreaOfWindow(hWnd As IntPtr) As Rectangle
    Function GetCurrentWorkingAreaOfWindow(window As Window) As Rectangle
    Function GetWindowPosition(hWnd As IntPtr) As WindowPosition
    Function GetWindowPosition(window As Window) As WindowPosition
    Sub SetWindowPosition(hWnd As IntPtr, position As WindowPosition)
    Sub SetWindowPosition(window As Window, position As WindowPosition)
    Function GetDisplayScalingFactor() As Double
End Interface
