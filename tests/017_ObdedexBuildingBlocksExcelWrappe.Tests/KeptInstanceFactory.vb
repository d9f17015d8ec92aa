Imports XL = Microsoft.Office.Interop.Excel

''' <summary>
''' The factory the program uses for a new Excel, keeping the instance it made for the test.
''' </summary>
Public Class KeptInstanceFactory
    Inherits NewExcelInstanceFactory

    Public Property Instance As IAmAExcelInstance

    Public Overrides Function CreateExcelInstance() As IAmAExcelInstance
        Instance = MyBase.CreateExcelInstance()
        Return Instance
    End Function

    Public ReadOnly Property App As XL.Application
        Get
            Return CType(Instance.App, XL.Application)
        End Get
    End Property
End Class

