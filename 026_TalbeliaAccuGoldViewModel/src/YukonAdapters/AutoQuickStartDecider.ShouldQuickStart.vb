' Decides whether the device should quick start by checking a list of rule functions.
Imports System.Diagnostics.CodeAnalysis
Imports Talbelia.Yukon.YukonClient.Common

Namespace YukonAdapters
    Partial Public Interface IAutoQuickStartDecider
        ReadOnly Property ShouldQuickStart() As Boolean
    End Interface

    Partial Public Class AutoQuickStartDecider

        Public ReadOnly Property ShouldQuickStart As Boolean Implements IAutoQuickStartDecider.ShouldQuickStart
            Get
                ' True only when every rule returns True; the rules run on each read, so the
                ' answer follows the current state.
                Return _rules.All(Function(func) func.Invoke())
            End Get
        End Property
    End Class
End Namespace
