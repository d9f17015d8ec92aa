''' <summary>
''' Adds no members or behaviour of its own to this class.
''' </summary>
Class SessionHeader

End Class
