' Abstract view-model base that holds a title fixed at construction; derived headers supply it and
' views read it through Title.
Imports GalaSoft.MvvmLight

Namespace Header
    Public MustInherit Class HeaderBase
        Inherits ViewModelBase

        Private _title As String

        Public ReadOnly Property Title As String
            Get
                Return _title
            End Get
        End Property

        Public Sub New(title As String)
            Me._title = title
        End Sub
    End Class
End Namespace
