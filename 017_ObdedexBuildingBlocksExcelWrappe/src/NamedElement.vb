' Base class whose Name turns a COMException from the derived GetName into a logged error and the
' fixed text ERROR; any other exception still propagates to the caller.
Imports System.Runtime.InteropServices
Imports Obdedex.LogWrapper

Public MustInherit Class NamedElement
    Implements IAmANamedElement

    Private Const ErrorFlag As String = "ERROR"

    Private Shared ReadOnly Log As Logger = New Logger(GetType(NamedElement).FullName)

    Public ReadOnly Property Name As String Implements IAmANamedElement.Name
        Get
            Try
                Return GetName()
            Catch ex As COMException
                Log.[Error]("Can not get name.", ex)
                Return ErrorFlag
            End Try
        End Get
    End Property

    Protected MustOverride Function GetName() As String
End Class
