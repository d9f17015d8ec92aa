Namespace Extensions.SpreadsheetExport.Modus

    ''' <summary>
    ''' Where an export goes.
    ''' </summary>
    Public MustInherit Class ModusBase
    End Class

    ''' <summary>
    ''' Into a new workbook.
    ''' </summary>
    Public Class NewFile
        Inherits ModusBase
    End Class

    ''' <summary>
    ''' Appended to a workbook file the user picks.
    ''' </summary>
    Public Class CustomFile
        Inherits ModusBase

        Public Property FilePath As String = String.Empty
    End Class

    ''' <summary>
    ''' Into a new workbook made from a template.
    ''' </summary>
    Public Class Template
        Inherits ModusBase

        Public Property Template As ExcelTemplate
    End Class

    ''' <summary>
    ''' Into a workbook open in a running Excel.
    ''' </summary>
    Public Class RunningInstance
        Inherits ModusBase

        Public Property InstanceName As String
    End Class

    ''' <summary>
    ''' A workbook template file.
    ''' </summary>
    Public Class ExcelTemplate

        Public Sub New(filePath As String)
            Me.FilePath = filePath
        End Sub

        Public ReadOnly Property FilePath As String

        Public ReadOnly Property DisplayName As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(FilePath)
            End Get
        End Property

    End Class

End Namespace
