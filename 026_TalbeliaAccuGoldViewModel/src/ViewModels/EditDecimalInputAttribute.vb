' Subclass of EditAttributeBase that declares no members of its own.
Imports System.ComponentModel.DataAnnotations

Namespace ViewModels

  Public Class EditDecimalInputAttribute
    Inherits EditAttributeBase

  End Class

End Namespace
