Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IAmazonS3DirectoryLocation
    Inherits IDirectoryLocation
End Interface
