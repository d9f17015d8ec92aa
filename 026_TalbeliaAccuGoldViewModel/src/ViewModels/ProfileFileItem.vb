' Wraps a saved measurement profile file as a list entry that carries the profile's id, name and
' description, plus localized context-menu labels, on top of the file data kept by the base item.
' Its one command passes a string argument from the view to the application messenger as a request
' to set a library preset and start measuring, so the item itself runs no measurement logic.
Imports GalaSoft.MvvmLight.CommandWpf
Imports Talbelia.AccuGold.ViewModel.Messages
Namespace ViewModels
    Public Class ProfileFileItem
        Inherits FileItem

        Private _Id As String
        Private _ProfileName As String
        Private _ProfileDescription As String
        Private _SetProfileAndStartCommand As RelayCommand(Of String)

        ''' <summary>
        ''' Short form for entries with no access history, which passes Date.MinValue as the last
        ''' accessed date.
        ''' </summary>
        Public Sub New(filePath As String, id As String, fullname As String, name As String, breadcrumb As String, description As String)
            Me.New(filePath, id, fullname, name, breadcrumb, description, Date.MinValue)

        End Sub
        Public Sub New(filePath As String, id As String, fullname As String, name As String, breadcrumb As String, description As String, lastAccessedDate As Date)
            MyBase.New(filePath, fullname, lastAccessedDate)
            Me._Id = id
            Me._ProfileName = name
            Me._ProfileDescription = description
            ' The command takes its argument from the binding rather than from _Id, so the view
            ' decides which file id is sent.
            Me._SetProfileAndStartCommand = New RelayCommand(Of String)(AddressOf OnSetProfileAndStart)

        End Sub
        Public ReadOnly Property Id As String
            Get
                Return _Id
            End Get

        End Property
        Public ReadOnly Property ProfileName As String
            Get
                Return _ProfileName
            End Get

        End Property


        Public ReadOnly Property ProfileDescription As String
            Get
                Return _ProfileDescription
            End Get
        End Property


        Public ReadOnly Property SetProfileAndStartCommand As RelayCommand(Of String)
            Get
                Return _SetProfileAndStartCommand
            End Get
        End Property

        Public ReadOnly Property ItemMenuRemoveLabel As String
            Get
                Return My.Resources.ViewModelResources.AppMenu_ProfileFavoritesContextMenu_Remove_Header
            End Get
        End Property
        Public ReadOnly Property ItemMenuViewLabel As String
            Get
                Return My.Resources.ViewModelResources.AppMenu_ProfileFavoritesContextMenu_View_Header
            End Get
        End Property

        ''' <summary>
        ''' Nothing here checks fileId, so Nothing or an empty string is sent on as is to whoever
        ''' handles the message.
        ''' </summary>
        Private Overloads Sub OnSetProfileAndStart(fileId As String)
            MessengerInstance.Send(Of SetLibraryPresetAndStartMeasuringMessage)(New SetLibraryPresetAndStartMeasuringMessage(fileId))
        End Sub

    End Class
End Namespace
