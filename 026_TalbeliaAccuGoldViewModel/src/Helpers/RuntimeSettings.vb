' Holds boolean flags by string key in one lazily created shared instance. Keys that were never
' stored read as False.
Imports Obdedex

Namespace Helpers
	Public NotInheritable Class RuntimeSettings
		Implements IHoldRuntimeSettings

		Private Shared _singletonInstance As RuntimeSettings
		Private _keyValueStore As New Dictionary(Of String, Boolean)

		Public Shared ReadOnly Property [Default] As IHoldRuntimeSettings
			Get
				If _singletonInstance Is Nothing Then
					_singletonInstance = New RuntimeSettings()
				End If

				Return _singletonInstance
			End Get
		End Property

		Private Sub New()
		End Sub

		Public Shared Sub Reset()
			' Clears the entries in place, so references obtained earlier from Default stay valid.
			' This requires Default to have been read at least once.
			_singletonInstance._keyValueStore.Clear()
		End Sub

		Public Function Load(key As String) As Boolean Implements IHoldRuntimeSettings.Load
			If Not _keyValueStore.ContainsKey(key) Then
				Return False
			Else
				Return _keyValueStore(key)
			End If

		End Function

		Public Sub Store(key As String, value As Boolean) Implements IHoldRuntimeSettings.Store
			' Overwrites any earlier value for the same key.
			_keyValueStore(key) = value
		End Sub
	End Class
End Namespace
