Imports System.Diagnostics.CodeAnalysis
Imports Talbelia.Yukon.YukonClient.Common

Namespace YukonAdapters
    Public Interface IAutoQuickStartDecider
        ReadOnly Property ShouldQuickStart() As Boolean
    End Interface

    ''' <summary>
    ''' Quick start is allowed only when every criterion returns True. An empty collection also
    ''' gives True. The criteria are evaluated on each read and stop at the first False.
    ''' </summary>
    Public Class AutoQuickStartDecider
        Implements IAutoQuickStartDecider

        ''' <summary>
        ''' The single criterion always returns False, so ShouldQuickStart is always False.
        ''' </summary>
        Public Shared Function GetFailing() As IAutoQuickStartDecider
            Return New AutoQuickStartDecider(New List(Of Func(Of Boolean))() From {Function() False}.AsReadOnly())
        End Function

        Private ReadOnly _criteria As IReadOnlyCollection(Of Func(Of Boolean))

        <SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")>
        Public Sub New(criteria As IReadOnlyCollection(Of Func(Of Boolean)))
            _criteria = criteria
        End Sub

        Public ReadOnly Property ShouldQuickStart As Boolean Implements IAutoQuickStartDecider.ShouldQuickStart
            Get
                Return _criteria.All(Function(func) func.Invoke())
            End Get
        End Property
    End Class
End Namespace
