Namespace Types

    ''' <summary>
    ''' Holds the one wave-to-integral translator the program shares; devices add their wave types
    ''' to it. The private constructor prevents instances.
    ''' </summary>
    Public NotInheritable Class IntegralItemTypeTranslatorFactory

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property IntegralItemTypeTranslator As New IntegralItemTypeTranslator()

    End Class

End Namespace
