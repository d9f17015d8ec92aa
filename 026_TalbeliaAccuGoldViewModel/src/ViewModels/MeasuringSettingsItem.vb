' Holds a read-only snapshot of one measuring settings set for display. A constructor copies the
' values in once, and they are exposed only through getters, so nothing here raises change
' notifications after construction.
Imports GalaSoft.MvvmLight
Imports Talbelia.AccuGold.MeasuringSettings
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace ViewModels
    Public Class MeasuringSettingsItem
        Inherits ObservableObject

        Private _Id As Guid
        Private _Title As String
        Private _CreatedAt As DateTime
        Private _UpdatedAt As DateTime

        Private _Settings As YukonDataDictionary

#Region "Properties"

        Public ReadOnly Property Id As Guid
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return _Title
            End Get
        End Property

        Public ReadOnly Property CreatedAt As DateTime
            Get
                Return _CreatedAt
            End Get
        End Property

        Public ReadOnly Property UpdatedAt As DateTime
            Get
                Return _UpdatedAt
            End Get
        End Property

        Public ReadOnly Property Settings As YukonDataDictionary
            Get
                Return _Settings
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Reads the five values from the given set and forwards them to the field constructor. A
        ''' Nothing set fails on the first member access.
        ''' </summary>
        Public Sub New(measuringSettingsSet As MeasuringSettingsSet)
            Me.New(measuringSettingsSet.Id, measuringSettingsSet.Title, measuringSettingsSet.CreatedAt, measuringSettingsSet.UpdatedAt, measuringSettingsSet.Settings)
        End Sub

        ''' <summary>
        ''' Assigns each argument unchanged and without checks, so a Nothing title or settings value
        ''' passes straight through to the properties.
        ''' </summary>
        Public Sub New(id As Guid, title As String, createdAt As Date, updatedAt As Date, settings As YukonDataDictionary)
            _Id = id
            _Title = title
            _CreatedAt = createdAt
            _UpdatedAt = updatedAt
            _Settings = settings
        End Sub

    End Class
End Namespace
