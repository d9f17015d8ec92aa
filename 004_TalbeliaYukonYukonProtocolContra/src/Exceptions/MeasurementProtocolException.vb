' Abstract base whose protected constructors let only derived classes create instances, giving
' command and packet errors one catch point.
Namespace Exceptions

    Public MustInherit Class MeasurementProtocolException
        Inherits Exception


        Protected Sub New()
        End Sub


        Protected Sub New(message As String)
            MyBase.New(message)

        End Sub


        Protected Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)

        End Sub


    End Class

End Namespace
