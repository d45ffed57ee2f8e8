''' <summary>The connection string of a data source (what the engine opens its connection with).</summary>
Partial Public Interface IDataSource
    ReadOnly Property ConnectionString As String
End Interface

Partial Public Class DatasourceNamed
    ''' <summary>
    ''' Declared Private, so it is reached only through an IDataSource reference; the getter
    ''' forwards to the class's own ConnectionString, and the interface adds no logic of its own.
    ''' </summary>
    Private ReadOnly Property IDataSource_ConnectionString As String Implements IDataSource.ConnectionString
        Get
            Return ConnectionString
        End Get
    End Property
End Class

Partial Public Class DatasourceSqlServerFile
    ''' <summary>
    ''' Same forwarding as DatasourceNamed; the file and server classes each answer from their own
    ''' ConnectionString.
    ''' </summary>
    Private ReadOnly Property IDataSource_ConnectionString As String Implements IDataSource.ConnectionString
        Get
            Return ConnectionString
        End Get
    End Property
End Class

Partial Public Class DatasourceSqlServer
    Private ReadOnly Property IDataSource_ConnectionString As String Implements IDataSource.ConnectionString
        Get
            Return ConnectionString
        End Get
    End Property
End Class
