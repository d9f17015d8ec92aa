' Decides whether recording starts automatically after a connection by evaluating a fixed list of
' boolean rules, all of which must return True. GetFailing and GetSuccessful build one-rule
' deciders that always answer False or True.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Collections.ObjectModel

Namespace YukonAdapters
    Partial Public Class AutoQuickStartDecider
        Implements IAutoQuickStartDecider
        Private ReadOnly _rules As ReadOnlyCollection(Of Func(Of Boolean))

        Public Sub New(rules As ReadOnlyCollection(Of Func(Of Boolean)))
            _rules = rules
        End Sub

        Public Shared Function GetFailing() As IAutoQuickStartDecider
            Dim rules As New List(Of Func(Of Boolean))
            rules.Add(Function() False)
            Return New AutoQuickStartDecider(New ReadOnlyCollection(Of Func(Of Boolean))(rules))
        End Function

        Public Shared Function GetSuccessful() As IAutoQuickStartDecider
            Dim rules As New List(Of Func(Of Boolean))
            rules.Add(Function() True)
            Return New AutoQuickStartDecider(New ReadOnlyCollection(Of Func(Of Boolean))(rules))
        End Function

        Public Function ShouldStartRecordingAfterConnect() As Boolean Implements IAutoQuickStartDecider.ShouldStartRecordingAfterConnect
            ' Enumerable.All stops at the first rule returning False, so later rules are not
            ' invoked. An empty rule list yields True.
            Return _rules.All(Function(x As Func(Of Boolean)) x.Invoke())
        End Function
    End Class
End Namespace
