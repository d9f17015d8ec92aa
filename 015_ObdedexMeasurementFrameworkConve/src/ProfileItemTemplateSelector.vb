' Chooses a profile menu DataTemplate by resource key. It uses the collapsed template when the
' item is shown inside a ComboBox and otherwise picks a template by item type.
Imports System.Windows.Controls
Imports Obdedex.MeasurementFramework.Profiles
Imports System.Windows

Public Class ProfileItemTemplateSelector
	Inherits DataTemplateSelector


	Public Sub New()

	End Sub

	Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate

		Dim contentPresenter As ContentPresenter = TryCast(container, ContentPresenter)

		If contentPresenter IsNot Nothing AndAlso contentPresenter.TemplatedParent.GetType Is GetType(ComboBox) Then
			Return contentPresenter.FindResource("ProfileMenuCollapsed")
		End If

		' The exact type test means a subclass of CustomProfile gets the not-custom template.
		If item.GetType Is GetType(CustomProfile) Then
			Return contentPresenter.FindResource("ProfileMenuCustomProfile")
		Else
			Return contentPresenter.FindResource("ProfileMenuNotCustom")
		End If
	End Function

End Class
