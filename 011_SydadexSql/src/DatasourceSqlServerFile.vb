' SQL Server data source whose database comes from a file: ConnectionString passes the server, the
' database and the FileInfo from AttachFile. The file path is Attach or, failing that, the file
' name of the Download URL placed in DownloadDirectory. DownloadData and DownloadDataAsync fetch
' that URL with WebClient and hand the bytes to Save, which writes them to the AttachFile path.
' DownloadPending tells whether that download still needs doing.
Imports System.ComponentModel
Imports System.Net
Imports Crono.Resources
<SDL("SQL SERVER FILE CONNECTION", SerializationModes.InOneLine)> _
Public Class DatasourceSqlServerFile : Implements IDataSource

    Friend Sub New(ds As AssignmentList, config As Config)
        Me.Server = ds.Item(Of System.String)("Server", config, Nothing)
        Me.DatabaseName = ds.Item(Of System.String)("DatabaseName", config, Nothing)
        Me.Attach = ds.Item(Of System.String)("Attach", config, Nothing)
        Me.Download = ds.Item(Of System.String)("Download", config, Nothing)
        Me.DownloadDirectory = ds.Item(Of System.String)("DownloadDirectory", config, Nothing)
    End Sub

    Public Sub New()

    End Sub

    Public Property Server As String

    Public Property DatabaseName As String

    Public Property Attach As String

    Public Property Download As String

    Public Property DownloadDirectory As String

    <NoSerialize> Public Property Dialect As Nullable(Of SqlDialect) Implements IDataSource.Dialect

    Public Property Name As String Implements IDataSource.Name

    Public ReadOnly Property ConnectionString As String
        Get
            Return SqlConnectionStringBuilder.GetConnection(Me.Server, Me.DatabaseName, Me.AttachFile)
        End Get
    End Property

    ''' <summary>
    ''' Attach wins whenever it is set, and the download pair is used only when both parts are set;
    ''' otherwise the result is Nothing. For DownloadDirectory "{TEMP}\db" and a Download URL ending
    ''' in "data.mdf", the path becomes "{TEMP}\db\data.mdf", and then {TEMP} is replaced by the
    ''' temp directory's full name.
    ''' </summary>
    Public Function AttachFile() As System.IO.FileInfo
        Dim f As String = Nothing
        If Me.Attach Is Nothing = False Then
            f = Me.Attach
        ElseIf Me.DownloadDirectory Is Nothing = False And Me.Download Is Nothing = False Then
            f = System.IO.Path.Combine(Me.DownloadDirectory, System.IO.Path.GetFileName(Me.Download))
        End If
        If f Is Nothing = False Then
            f = f.Replace("{TEMP}", Directories.TempDirectory.FullName)
            If f.Contains("{MYDOCUMENTS}") Then f = f.Replace("{MYDOCUMENTS}", Directories.MyDocumentsDirectory.FullName)
            Return New System.IO.FileInfo(f)
        Else
            Return Nothing
        End If
    End Function

    Public Function DownloadSize() As Long
        Return Me.DownloadUri.DownloadSize
    End Function

    Public Function DownloadPending() As Boolean
        ' True only when a target path and a download URL both exist and the file is not yet on
        ' disk. An invalid Download URL throws QueryException here.
        Return Me.AttachFile Is Nothing = False AndAlso Me.DownloadUri Is Nothing = False AndAlso AttachFile.Exists = False
    End Function

    Public Event DownloadProgressChanged As DownloadProgressChangedEventHandler
    Public Event DownloadDataCompleted As AsyncCompletedEventHandler

    Public Sub DownloadDataAsync()
        Dim c As New WebClient
        AddHandler c.DownloadProgressChanged, Sub(sender As Object, e As DownloadProgressChangedEventArgs)
                                                  RaiseEvent DownloadProgressChanged(Me, e)
                                              End Sub
        ' The Finally block raises DownloadDataCompleted, with this object as sender, even when
        ' reading e.Result or saving throws, such as after a failed or cancelled download.
        AddHandler c.DownloadDataCompleted, Sub(sender As Object, e As DownloadDataCompletedEventArgs)
                                                Try
                                                    Me.Save(e.Result)
                                                Finally
                                                    RaiseEvent DownloadDataCompleted(Me, e)
                                                End Try
                                            End Sub
        c.DownloadDataAsync(Me.DownloadUri)
    End Sub

    Public Sub DownloadData()
        Dim c As New WebClient
        Me.Save(c.DownloadData(Me.DownloadUri))
    End Sub

    Friend Sub Save(data As Byte())
        ' AttachFile is rebuilt on each call, so the paths that are checked, deleted and written
        ' all come from the current property values.
        If Me.AttachFile.Exists Then Me.AttachFile.Delete()
        System.IO.File.WriteAllBytes(Me.AttachFile.FullName, data)
    End Sub

    Public Function DownloadUri() As System.Uri
        If Me.Download Is Nothing Then Return Nothing
        ' Only absolute, well-formed URLs pass. A relative path such as "files\data.mdf" throws
        ' QueryException with the bad value in the message.
        If Uri.IsWellFormedUriString(Me.Download, UriKind.Absolute) = False Then Throw New QueryException("Dirección URL de descarga inválida: " & Me.Download, Nothing)
        Return New Uri(Me.Download)
    End Function
End Class
