' Holds the values a combo box may offer and the currently chosen one. Both are set once by the
' constructor, and the caller's list reference is stored as given.
Imports System.ComponentModel.DataAnnotations
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

Namespace ViewModels

Public Class EditComboBoxAttribute
  Inherits EditAttributeBase

  Public ReadOnly Property PossibleValues As List(Of AbstractType)
  Public ReadOnly Property ActualValue As AbstractType
  
  Public Sub New(possibleValues As List(Of AbstractType), actualValue As AbstractType)
    _PossibleValues = possibleValues
    _ActualValue = actualValue
  End Sub

End Class

End Namespace
