' An exception type usable only inside its assembly, offering the three standard Exception
' constructors.
Namespace YukonAdapters
Friend Class YukonSessionLoaderException
    Inherits Exception
    Friend Sub New()
    End Sub

    Friend Sub New(message As String)
        MyBase.New(message)
    End Sub

    Friend Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
End Namespace
