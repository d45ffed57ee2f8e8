' Declares a drive contract with a unique name, icons in two sizes, settable or default
' credentials, and conversion between path strings and file or directory locations, plus a listing
' of its files.
Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IDrive
    ReadOnly Property UniqueName As String
    ReadOnly Property Icon16 As Images16
    ReadOnly Property Icon32 As Images32
    Property Credentials As IDriveCredentials
    Property UseDefaultCredentials As Boolean
    ReadOnly Property DefaultCredentials As IDriveCredentials
    Function CreateFileLocation(path As String) As IFileLocation
    Function CreateDirectoryLocation(path As String) As IDirectoryLocation
    Function FilePathFromLocation(location As ILocation) As String
    Function GetFiles() As IEnumerable(Of IFileLocation)
End Interface
