' Holds the server settings: name, install folder, bindings, address, log database and auth keys.
' Save writes the object to the server configuration file through its interface type. The
' installed version is read on demand from an UPDATES file in the install folder.
Imports System.IO
Imports Sydadex.Sql

Public Class ServerConfiguration
    Implements IServerConfiguration

    Public Property ServerName() As String Implements IServerConfiguration.ServerName

    Public Property InstallDirectory() As DirectoryInfo Implements IServerConfiguration.InstallDirectory

    Public Property Bindings() As IEnumerable(Of BindingConfiguration) Implements IServerConfiguration.Bindings

    Public Property ServerAddress() As Uri Implements IServerConfiguration.ServerAddress

    Public Property LogDataBase() As IDataSource Implements IServerConfiguration.LogDataBase

    Public Property IsLogEnabled() As Boolean Implements IServerConfiguration.IsLogEnabled

    Public Property UseHttpsRedirection() As Boolean Implements IServerConfiguration.UseHttpsRedirection

    Public Sub Save()

        Files.ServerConfiguration.SaveObject(Of IServerConfiguration)(Me)

    End Sub

    Public Property GoogleAuthKeys() As GoogleAuthKeys Implements IServerConfiguration.GoogleAuthKeys

    Public ReadOnly Property UpdateFile() As FileInfo
        Get
            ' Without an install folder there is no update file, and InstalledVersion then returns
            ' Nothing.
            If Me.InstallDirectory Is Nothing Then Return Nothing
            Return Me.InstallDirectory.Combine("UPDATES")
        End Get
    End Property

    Public ReadOnly Property InstalledVersion() As String
        Get
            If UpdateFile.IsNotNullAndExists Then
                Dim updates = UpdateFile.TrySydadexDeserialize(Of UpdateInfo)()
                ' Gives Nothing when the file cannot be deserialized, because the deserialize call
                ' yields Nothing and the null-conditional stops there.
                Return updates?.Version.DisplayString()
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class
