''' <summary>
''' Reuses a running Excel instance when one is available and responsive, otherwise delegates to the
''' injected factory. FetchRunningExcelInstances supplies candidates in order, and the first one
''' that is not Nothing and has an active window wins. _instanceCreated records whether the fallback
''' ran: CreateExcelWindow resets it, makes the chosen instance visible, then reads it only after
''' the lookup because arguments evaluate left to right. CreateExcelInstance skips both the reset
''' and the visibility step.
''' </summary>
Public MustInherit Class RunningExcelInstanceFactoryBase
    Inherits ExcelInstanceFactoryBase

    Private ReadOnly _newExcelInstanceFactory As ICreateAExcelInstance
    Private _instanceCreated As Boolean

    Protected MustOverride Function FetchRunningExcelInstances() As IEnumerable(Of IAmAExcelInstance)

    Protected Sub New(ByVal newExcelInstanceFactory As ICreateAExcelInstance)
        _newExcelInstanceFactory = newExcelInstanceFactory
    End Sub

    Public Overrides Function CreateExcelWindow() As IAmAExcelWindow
        _instanceCreated = False
        Return New ExcelWindow(MakeInstanceVisible(GetRunningInstanceOrCreateNew()), _instanceCreated)
    End Function

    Public Overrides Function CreateExcelInstance() As IAmAExcelInstance
        Return GetRunningInstanceOrCreateNew()
    End Function

    Private Function GetRunningInstanceOrCreateNew() As IAmAExcelInstance
        Dim instance As IAmAExcelInstance = Nothing
        For Each nextInstance As IAmAExcelInstance In FetchRunningExcelInstances()
            If ExcelInstanceIsAvailableAndResponsive(nextInstance) Then
                instance = nextInstance
                Exit For
            End If
        Next

        If instance Is Nothing Then
            instance = _newExcelInstanceFactory.CreateExcelInstance()
            _instanceCreated = True
        End If
        Return instance
    End Function

    Private Shared Function ExcelInstanceIsAvailableAndResponsive(ByVal excelInstance As IAmAExcelInstance) As Boolean
        Return excelInstance IsNot Nothing AndAlso excelInstance.ActiveWindowIsSet
    End Function
End Class
