' Opens a zip archive over the given stream and returns it wrapped in ZipFileWrapper as an
' IAmAZipFile.
Imports Obdedex.MeasurementFramework.Zip
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip

Public Class ZipFileFactory
    Implements IAmAZipFileFactory

    Public Function Create(fileStream As System.IO.Stream) As IAmAZipFile Implements IAmAZipFileFactory.Create
        Return New ZipFileWrapper(New ZipFile(fileStream))
    End Function
End Class
