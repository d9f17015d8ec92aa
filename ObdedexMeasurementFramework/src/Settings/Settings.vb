Imports System.Xml.Linq
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Settings

    ''' <summary>
    ''' Names a group of settings; identifiers are equal when name and id are.
    ''' </summary>
    Public Class SettingsIdentifier

        Public Sub New(name As String, id As Guid)
            Me.Name = name
            Me.Id = id
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Id As Guid

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, SettingsIdentifier)
            Return other IsNot Nothing AndAlso other.Id = Id AndAlso other.Name = Name
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Id.GetHashCode() Xor If(Name, "").GetHashCode()
        End Function

    End Class

    ''' <summary>
    ''' Settings stored as XML under an identifier.
    ''' </summary>
    Public Class XSettingsItem

        Public Sub New(identifier As SettingsIdentifier, settings As XElement)
            Me.Identifier = identifier
            Me.Settings = settings
        End Sub

        Public ReadOnly Property Identifier As SettingsIdentifier
        Public ReadOnly Property Settings As XElement

    End Class

    ''' <summary>
    ''' The setting a group of choices sets: an item type; Key is its id as text.
    ''' </summary>
    Public Class SettingsGroupId

        Public Sub New(identifier As ItemType)
            Me.New(identifier, identifier.LabelResource)
        End Sub

        Public Sub New(identifier As ItemType, labelResource As LabelResource)
            Me.Identifier = identifier
            Me.LabelResource = labelResource
        End Sub

        Public ReadOnly Property Identifier As ItemType
        Public ReadOnly Property LabelResource As LabelResource

        Public ReadOnly Property Key As String
            Get
                Return Identifier.Id.ToString()
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One choice of a setting: its value, id, label and whether it is selected and may be chosen.
    ''' A case without a value is empty, and an empty case equals Nothing under =.
    ''' </summary>
    Public Class SettingCase

        Public Sub New()
        End Sub

        Public Sub New(value As ValueBase, caseId As String, labelResource As LabelResource, isSelected As Boolean, isAvailable As Boolean)
            Me.Value = value
            Me.CaseId = caseId
            Me.LabelResource = labelResource
            Me.IsSelected = isSelected
            Me.IsAvailable = isAvailable
        End Sub

        Public Shared ReadOnly Property Empty As SettingCase
            Get
                Return New SettingCase()
            End Get
        End Property

        Public ReadOnly Property Value As ValueBase
        Public ReadOnly Property CaseId As String
        Public ReadOnly Property LabelResource As LabelResource
        Public ReadOnly Property IsSelected As Boolean
        Public ReadOnly Property IsAvailable As Boolean

        Public ReadOnly Property IsSet As Boolean
            Get
                Return Value IsNot Nothing
            End Get
        End Property

        Public Shared Operator =(left As SettingCase, right As SettingCase) As Boolean
            Dim leftSet = left IsNot Nothing AndAlso left.IsSet
            Dim rightSet = right IsNot Nothing AndAlso right.IsSet
            If Not leftSet OrElse Not rightSet Then Return leftSet = rightSet
            Return left.CaseId = right.CaseId AndAlso left.Value.IsEqual(right.Value)
        End Operator

        Public Shared Operator <>(left As SettingCase, right As SettingCase) As Boolean
            Return Not left = right
        End Operator

    End Class

End Namespace
