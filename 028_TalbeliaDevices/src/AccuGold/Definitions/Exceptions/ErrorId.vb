Namespace AccuGold.Definitions.Exceptions

    ''' <summary>
    ''' Identifies the device error behind a connection or measurement-loop fault. The callers give
    ''' none of their own yet, so each fault carries <see cref="Empty"/>.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ErrorId

        Private Shared ReadOnly _empty As New ErrorId(String.Empty)

        Public ReadOnly Property Id As String

        Public Sub New(id As String)
            Me.Id = id
        End Sub

        ''' <summary>The id of a fault that names no device error.</summary>
        Public Shared ReadOnly Property Empty As ErrorId
            Get
                Return _empty
            End Get
        End Property

    End Class

End Namespace
