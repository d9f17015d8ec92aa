' Carries one row of coefficients through data-contract serialization, which stores the backing
' array, not the property.
Imports System.Runtime.Serialization

Namespace Digitizer
<DataContract(Namespace:="Talbelia.Devices")>
Public Class CoeffRowDTO

    ''' <summary>
    ''' Upper bound 7 makes eight elements, all zero until set; Col hands out this same array.
    ''' </summary>
    <DataMember()>
    Private _col(7) As Double

    <IgnoreDataMember>
    Public Property Col As Double()
        Get
            Return Me._col
        End Get
        Set(ByVal value As Double())
            Me._col = value
        End Set
    End Property

End Class
End Namespace
