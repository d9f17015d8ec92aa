' Wraps an open stream in a zip-file abstraction.
Imports System.IO

Public Interface IAmAZipFileFactory
    Function Create(ByVal fileStream As Stream) As Helpers.Zip.IAmAZipFile
End Interface
