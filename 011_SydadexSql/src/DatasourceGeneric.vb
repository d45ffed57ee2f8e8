' Data source that carries a ready connection string as given. The Friend constructor reads it
' from an assignment list, and ToString writes it back as one SDL line.
Imports System.Config
Imports Crono.Resources
<SDL("GENERIC CONNECTION", SerializationModes.InOneLine)> _
Public Class DatasourceGeneric : Implements IDataSource

    Public Sub New()

    End Sub

    Friend Sub New(ds As AssignmentList, config As Config)
        Me.ConnectionString = ds.Item(Of System.String)("ConnectionString", config, Nothing)
    End Sub

	Public Property ConnectionString As String

    Public Property Name As String Implements IDataSource.Name

    Public Property Dialect As Nullable(Of SqlDialect) Implements IDataSource.Dialect

    ''' <summary>
    ''' Private explicit implementation marked NoSerialize, so the interface returns the public
    ''' ConnectionString and only that property is serialized.
    ''' </summary>
    <NoSerialize> Private ReadOnly Property IDataSource_ConnectionString As String Implements IDataSource.ConnectionString
        Get
            Return Me.ConnectionString
        End Get
	End Property

    Public Overrides Function ToString() As String
        Return Me.CronoSerialize
    End Function

End Class
