Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows
Imports System.Windows.Interactivity
Imports GalaSoft.MvvmLight.Messaging

Namespace Actions
    ''' <summary>
    ''' Derived actions implement ExecuteAction and read the received MVVM Light message through
    ''' Message.
    ''' </summary>
    Public MustInherit Class TriggerActionBase(Of T As MessageBase)
        Inherits TriggerAction(Of FrameworkElement)

        ''' <summary>
        ''' Backing field for Message; T must derive from MVVM Light's MessageBase, so any value
        ''' held here is a message type.
        ''' </summary>
        Private _message As T
        Private _callback As Action

#Region "Protected Properties"

        ''' <summary>
        ''' Returns the stored message as it stands, so it is Nothing until a value has been
        ''' assigned to the field.
        ''' </summary>
        Protected ReadOnly Property Message As T
            Get
                Return Me._message
            End Get
        End Property

        ''' <summary>
        ''' Gives derived actions the stored delegate; it is Nothing until assigned, so check before
        ''' invoking.
        ''' </summary>
        Protected ReadOnly Property Callback As Action
            Get
                Return Me._callback
            End Get
        End Property

#End Region


#Region "Protected Methods"

        ''' <summary>
        ''' Every concrete subclass must implement this.
        ''' </summary>
        Protected MustOverride Sub ExecuteAction()

#End Region

    End Class
End Namespace
