Imports System.Runtime.Serialization

''' <summary>
''' String-keyed bag of arbitrary values; the protected constructor forwards runtime serialization
''' data to the Dictionary base.
''' </summary>
<Serializable()>
Public Class XmlElementDictionary
    Inherits Dictionary(Of String, Object)

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Public Sub New()
    End Sub

End Class

''' <summary>
''' Same shape, mapping names to Type values.
''' </summary>
Public Class XmlElementTypeDictionary
    Inherits Dictionary(Of String, Type)

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Public Sub New()
    End Sub
End Class
