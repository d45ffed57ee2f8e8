''' <summary>
''' Describes a catalog, meaning its data source, business items, authorizations, tables and joins,
''' with Dialect set to SQLServer until assigned. Initialize, called through IInitialize, hands all
''' setup to InitializeCatalog.
''' </summary>
<SerializationPriority(SerializationPriorities.Low)> _
Friend Class Catalog
    Implements ICatalog, IInitialize


#Region "Properties"

    Public Property Name As String Implements ICatalog.Name

    Public Property DataSource As IDataSource Implements ICatalog.DataSource

    Public Property Guid As String Implements ICatalog.Guid

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations

    Public Property Tables As List(Of ITable) Implements ICatalog.Tables

    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins

    Public Property Dialect As SqlDialect = SqlDialect.SQLServer Implements ICatalog.Dialect


#End Region

    ''' <summary>
    ''' The opt argument is ignored, so every initialization mode makes the same InitializeCatalog
    ''' call.
    ''' </summary>
    Public Sub Initialize(opt As InitializationOptions) Implements IInitialize.Initialize
        Me.InitializeCatalog()
    End Sub
End Class
