Namespace Licenses
    ''' <summary>
    ''' A license file that is no valid license; Message tells why.
    ''' </summary>
    Public Class InvalidLicense
        Inherits License

        Private ReadOnly _message As String

        ''' <summary>
        ''' licenseBaseInformation may be Nothing; the base then reads Identifier as Nothing and
        ''' IssueDate as Date.MinValue.
        ''' </summary>
        Public Sub New(filePath As String, licenseBaseInformation As XDocument, message As String)
            MyBase.New(filePath, licenseBaseInformation)
            _message = message
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

        ''' <summary>
        ''' Always False, so code that filters on IsValid skips this license whatever its document
        ''' holds.
        ''' </summary>
        Public Overrides ReadOnly Property IsValid As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
