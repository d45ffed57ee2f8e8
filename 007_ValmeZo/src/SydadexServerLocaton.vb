' Holds obsolete location and list types that the Sql layer maps by the names in their SDL
' attributes. SydadexServerDirectoryLocation stores ServerUri and Path and combines them on demand
' into PathUri, and Uri, Localizator, DirectoryName and the protected Name are all derived from
' that one value. Its Initialize must run after loading to fold a legacy drive into ServerUri.
' SydadexServerLocation stores just InvariantAddress. OldCatalogList and OldReportList each wrap a
' single definition behind the IOldCatalogList and IOldReportList interfaces.
Imports System.IO
Imports Sydadex.Sql

''' <summary>
''' Kept only so that older saved data naming a server directory can still be read. Initialize
''' moves the drive's Url into ServerUri and clears SydadexServerDrive, so after loading only
''' ServerUri and Path carry the location.
''' </summary>
<Sql.SDL("SYDADEX SERVER DIRECTORY LOCATION", SerializationModes.SingleInstanceMode)>
<System.Obsolete("BORRAR PRONTO")>
Public Class SydadexServerDirectoryLocation
    Implements IDirectoryLocation, IGeneralPathParentItem(Of IDirectoryLocation), Sql.IInitialize

    ''' <summary>
    ''' Base of every derived location. While it is Nothing, PathUri, Uri, Localizator,
    ''' DirectoryName and Name all return Nothing.
    ''' </summary>
    Public Property ServerUri As Uri
    Public Property SydadexServerDrive As SydadexServerDrive
    ''' <summary>
    ''' Appended to ServerUri by CombineUrl, and not read at all when ServerUri is Nothing.
    ''' </summary>
    Public Property Path As String

    ''' <summary>
    ''' Derived from PathUri and not stored, so saved data holds only ServerUri,
    ''' SydadexServerDrive and Path.
    ''' </summary>
    <NoSerialize>
    Public ReadOnly Property Uri As Uri Implements IGeneralPathParentItem(Of IDirectoryLocation).Uri
        Get
            Return Me.PathUri
        End Get
    End Property

    <NoSerialize>
    Public ReadOnly Property PathUri As Uri
        Get
            ' Reading ServerUri once into a local means the Nothing check and CombineUrl see the
            ' same value. For example, a Nothing ServerUri returns Nothing without calling
            ' CombineUrl, whatever Path holds.
            Dim serverUriValue As Uri = Me.ServerUri
            If serverUriValue Is Nothing Then Return Nothing
            Return CombineUrl(serverUriValue, Me.Path)
        End Get
    End Property

    <NoSerialize>
    Protected ReadOnly Property Name As String
        Get
            ' Same derivation as DirectoryName: the last segment that GetFilename takes from
            ' PathUri, or Nothing when there is no PathUri.
            Dim myPathUri As Uri = Me.PathUri
            If myPathUri Is Nothing Then Return Nothing
            Return myPathUri.GetFilename
        End Get
    End Property


    Public ReadOnly Property Localizator As String Implements IDirectoryLocation.Localizator
        Get
            ' The null-conditional gives a Nothing Localizator instead of an exception when Uri is
            ' Nothing. Otherwise it returns the absolute text of the combined ServerUri and Path.
            Return Me.Uri?.AbsoluteUri
        End Get
    End Property

    ''' <summary>
    ''' One property serves as both IDirectoryLocation.DirectoryName and
    ''' IGeneralPathParentItem.Name, so the two names always agree.
    ''' </summary>
    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName, IGeneralPathParentItem(Of IDirectoryLocation).Name
        Get
            Dim myPathUri As Uri = Me.PathUri
            If myPathUri Is Nothing Then Return Nothing
            Return myPathUri.GetFilename
        End Get
    End Property

    ''' <summary>
    ''' Nothing once Initialize has run on data that had a drive, because Initialize clears
    ''' SydadexServerDrive.
    ''' </summary>
    Public ReadOnly Property Drive As IDrive Implements IGeneralPathParentItem(Of IDirectoryLocation).Drive
        Get
            Return Me.SydadexServerDrive
        End Get
    End Property

    Public Function ParentDirectory() As IDirectoryLocation Implements IDirectoryLocation.ParentDirectory, IGeneralPathParentItem(Of IDirectoryLocation).Parent
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Leaves ServerUri, SydadexServerDrive and Path as Nothing. The Sql layer is expected to fill
    ''' them from saved data, with Initialize called afterwards.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub Delete() Implements IDirectoryLocation.Delete
        Throw New NotImplementedException()
    End Sub

    Public Function Exists() As Boolean Implements IDirectoryLocation.Exists
        Throw New NotImplementedException()
    End Function

    Public Sub Create() Implements IDirectoryLocation.Create
        Throw New NotImplementedException()
    End Sub

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        Throw New NotImplementedException()
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        Throw New NotImplementedException()
    End Function

    <System.Obsolete("Actualmente lo hace el cliente desde la raiz, lo ideal sería que el servidor devolviera los ficheros desde la ruta proporcionada")>
    Public Function GetFiles(pattern As String, mode As SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        Throw New NotImplementedException()
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        Throw New NotImplementedException()
    End Function

    Public Function GenerateAccessiblePath() As AccessiblePath
        Throw New NotImplementedException()
    End Function

    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        ' Lists the Localizator of each file GetFiles returns for pattern "*" across all
        ' subdirectories, so its result depends entirely on GetFiles.
        Return Me.GetFiles("*", SearchOption.AllDirectories).Select(Function(f) f.Localizator)
    End Function

    Public Sub Initialize(opt As InitializationOptions) Implements Sql.IInitialize.Initialize
        ' With no drive, nothing changes and a ServerUri read from data is kept. With a drive, its
        ' Url overwrites ServerUri even if the Url is Nothing. For example, drive.Url = Nothing
        ' replaces a stored ServerUri with Nothing. Clearing the drive makes a second call a
        ' no-op.
        If Me.SydadexServerDrive IsNot Nothing Then
            Me.ServerUri = Me.SydadexServerDrive.Url
            Me.SydadexServerDrive = Nothing
        End If
    End Sub


End Class

''' <summary>
''' Only Url is ever read, and only by SydadexServerDirectoryLocation.Initialize.
''' </summary>
<Sql.SDL("SYDADEX SERVER DRIVE")>
<System.Obsolete("BORRAR PRONTO")>
Public Class SydadexServerDrive
    Public Property Url As Uri
End Class
''' <summary>
''' Uses SingleInstanceMode like SydadexServerDirectoryLocation, under its own SDL name.
''' </summary>
<Sql.SDL("SYDADEX SERVER LOCATION",
         Sydadex.Sql.SerializationModes.SingleInstanceMode)>
<System.Obsolete("Es necesario implementar IFileLocation mientras se actualizan los servidores")>
Public Class SydadexServerLocation
    Implements IFileLocation

    ''' <summary>
    ''' The only stored value on this class. No other member here reads it.
    ''' </summary>
    Public Property InvariantAddress As Uri

    Public ReadOnly Property FileName As String Implements IFileLocation.FileName
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements IFileLocation.IsReadOnly
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property Localizator As String Implements IFileLocation.Localizator
        Get
            Throw New NotImplementedException
        End Get
    End Property


    Public Function ReadAllBytes() As Byte() Implements IFileLocation.ReadAllBytes
        Throw New NotImplementedException
    End Function

    Public Function ReadAllText() As String Implements IFileLocation.ReadAllText
        ' Decodes whatever ReadAllBytes returns through the GetString extension, so this text
        ' follows that byte source and that extension's encoding.
        Return Me.ReadAllBytes.GetString
    End Function

    Public Sub WriteBytes(bytes() As Byte) Implements IFileLocation.WriteBytes
        Throw New NotImplementedException
    End Sub

    Public Sub UpdateReadOnlyState() Implements IFileLocation.UpdateReadOnlyState
        Throw New NotImplementedException
    End Sub

    Public Sub CreateIfNotExists() Implements IFileLocation.CreateIfNotExists
        Throw New NotImplementedException
    End Sub

    Public Sub WriteHeaderProperty(Of T)(name As String, value As T) Implements IFileLocation.WriteHeaderProperty
        Throw New NotImplementedException
    End Sub


    Public Function Exists() As Boolean Implements IFileLocation.Exists
        Throw New NotImplementedException
    End Function

    Public Sub Delete() Implements IFileLocation.Delete
        Throw New NotImplementedException
    End Sub


    Public Function ParentDirectory() As IDirectoryLocation Implements IFileLocation.ParentDirectory
        Throw New NotImplementedException
    End Function

End Class

<System.Obsolete("BORRAR PRONTO")>
Public Class OldCatalogList
    Implements IOldCatalogList

    ''' <summary>
    ''' The parameterless constructor leaves Catalogs as Nothing until it is assigned or loaded.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The whole state of the class: a single CatalogDefinition exposed through IOldCatalogList.
    ''' </summary>
    Public Property Catalogs As CatalogDefinition Implements IOldCatalogList.Catalogs

End Class

<System.Obsolete("BORRAR PRONTO")>
Public Class OldReportList
    Implements IOldReportList

    ''' <summary>
    ''' The parameterless constructor leaves Reports as Nothing until it is assigned or loaded.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The whole state of the class: a single ReportDefinition exposed through IOldReportList.
    ''' </summary>
    Public Property Reports As ReportDefinition Implements IOldReportList.Reports

End Class

''' <summary>
''' The SDL name sits on the interface, not on OldCatalogList, which carries only the Obsolete
''' attribute.
''' </summary>
<Sql.SDL("CATALOG LIST")>
<System.Obsolete("BORRAR PRONTO")>
Public Interface IOldCatalogList
    Property Catalogs As CatalogDefinition

End Interface

''' <summary>
''' Unlike IOldCatalogList, this interface has an SDL name but no Obsolete attribute, so using it
''' raises no obsolete warning.
''' </summary>
<Sql.SDL("REPORT LIST")>
Public Interface IOldReportList
    Property Reports As ReportDefinition

End Interface
