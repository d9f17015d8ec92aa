Imports System.Windows
Imports System.Windows.Interactivity
Imports GalaSoft.MvvmLight.Messaging

Namespace Actions
    ''' <summary>
    ''' Sources:
    ''' http://www.codeproject.com/Articles/227838/Invoke-Methods-with-MVVM-and-MVVM-Light
    ''' </summary>
    Public MustInherit Class TriggerActionBase(Of T As MessageBase)
    Inherits TriggerAction(Of FrameworkElement)

#Region "Members"

    Private _message As T
    Private _callback As Action

#End Region

#Region "Prop"

    ''' <summary>
    ''' Each subclass reads its payload from Message.Content. The type parameter ties each action to
    ''' one message type.
    ''' </summary>
    Protected ReadOnly Property Message As T
        Get
            Return _message
        End Get
    End Property

    Protected ReadOnly Property Callback As Action
        Get
            Return _callback
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Subclasses put their work here and must handle a missing Target themselves, as the DataGrid
    ''' actions do with their early Return.
    ''' </summary>
    Protected MustOverride Sub ExecuteAction()

    ''' <summary>
    ''' Called by the trigger with the event arguments of the view model's InteractionRequest:
    ''' keeps its message and callback for ExecuteAction, then runs it.
    ''' </summary>
    Protected Overrides Sub Invoke(parameter As Object)
        Dim args = TryCast(parameter, Talbelia.AccuGold.ViewModel.Helpers.InteractionRequestEventArgs)
        If args Is Nothing Then Return
        _message = TryCast(args.Context, T)
        _callback = args.Callback
        ExecuteAction()
    End Sub

#End Region

End Class
End Namespace
