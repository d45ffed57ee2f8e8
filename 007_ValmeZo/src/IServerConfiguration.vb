' Hosting settings for a server: name, install directory, bindings, address, log database, and the
' logging and HTTPS flags.
Imports Sydadex.Sql

Public Interface IServerConfiguration
    Property ServerName As String
    ''' <summary>
    ''' Serialized as a plain string rather than as a nested object.
    ''' </summary>
    <SerializeAsString>
    Property InstallDirectory As IO.DirectoryInfo
    Property Bindings As IEnumerable(Of BindingConfiguration)
    Property ServerAddress As Uri
    Property LogDataBase As Sql.IDataSource
    Property IsLogEnabled As Boolean
    Property UseHttpsRedirection As Boolean
    Property GoogleAuthKeys As GoogleAuthKeys
End Interface
