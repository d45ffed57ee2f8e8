' Defines a drive that points at a server by address, with a demo flag, on top of IDrive. UriDrive
' is a separate IDrive whose identity comes from a single Uri. It does not implement
' ISydadexServerDrive, and its GetServerInfo is not part of IDrive, so callers reach that method
' only through a UriDrive reference.
Imports Sydadex.Sql

''' <summary>
''' Esta interface representa el acceso a un SydadexServer de nuestra red tanto si es local como externo
''' </summary>
<SDL("SYDADEX SERVER DRIVE")>
Public Interface ISydadexServerDrive
    Inherits IDrive

    Property Url As Uri
    Property IsDemo As Boolean

End Interface

<SDL("URI DRIVE")>
Public Class UriDrive
    Implements IDrive
    Public Property Uri As Uri

    ''' <summary>
    ''' The Uri's text doubles as the drive's unique name, so two UriDrive objects with equal
    ''' addresses report the same name.
    ''' </summary>
    ReadOnly Property UniqueName As String Implements IDrive.UniqueName
        Get
            Return Uri.ToString
        End Get
    End Property

    Public ReadOnly Property Icon16 As Images16 Implements IDrive.Icon16
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Public ReadOnly Property Icon32 As Images32 Implements IDrive.Icon32
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Property Credentials As IDriveCredentials Implements IDrive.Credentials
    Property UseDefaultCredentials As Boolean Implements IDrive.UseDefaultCredentials
    ''' <summary>
    ''' There are no built-in credentials: this property always returns Nothing, so
    ''' UseDefaultCredentials gets no credentials object from here and only what is stored in
    ''' Credentials can be supplied.
    ''' </summary>
    ReadOnly Property DefaultCredentials As IDriveCredentials Implements IDrive.DefaultCredentials
        Get
            Return Nothing
        End Get
    End Property

    Function CreateFileLocation(path As String) As IFileLocation Implements IDrive.CreateFileLocation
        Throw New NotImplementedException
    End Function

    Function CreateDirectoryLocation(path As String) As IDirectoryLocation Implements IDrive.CreateDirectoryLocation
        Throw New NotImplementedException
    End Function

    Function FilePathFromLocation(location As ILocation) As String Implements IDrive.FilePathFromLocation
        Throw New NotImplementedException
    End Function

    Function GetServerInfo() As IRegisteredServerInfo
        Throw New NotImplementedException
    End Function

    Function GetFiles() As IEnumerable(Of IFileLocation) Implements IDrive.GetFiles
        Throw New NotImplementedException()
    End Function
End Class
