Namespace Units

    ''' <summary>
    ''' A prefix a unit is scaled by; SIMetricPrefix is the kind the framework has. (A data
    ''' contract, as the prefixes it is the base of are serialized with units.)
    ''' </summary>
    <DataContract(Namespace:="http://ns.obdedex.de/MMF/")>
    Public MustInherit Class Prefix
    End Class

End Namespace
