' Adds a read-only icon string to a localized command. The other arguments pass unchanged to
' UICommandWithGlobalization; subclasses supply a fixed icon and resource keys.
Imports System.Resources
Imports System.Windows.Input

Public Class UICommandWithIcon
    Inherits UICommandWithGlobalization

    Public ReadOnly Property Icon As String

    Public Sub New(
        command As ICommand,
        icon As String,
        resourceManager As ResourceManager,
        labelResourceKey As String,
        tooltipResourceKey As String,
        isVisible As Boolean
        )
        MyBase.New(command, resourceManager, labelResourceKey, tooltipResourceKey, isVisible)
        Me.Icon = icon
    End Sub
End Class
