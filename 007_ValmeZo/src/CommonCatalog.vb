' Holds a catalog's configuration and exposes it through several interfaces, and defines
' LinkedQuery, a query tree in which each child carries its ancestors' keys. The Views setter
' passes the catalog to each view it receives, and Initialize fills in defaults before checking
' versions and trimming translations. A LinkedQuery's Items setter links each child back to its
' parent. Its select clause and rendered text then draw on that parent chain and on the catalog.
Imports ValmeZo.AIParsing
Imports Sydadex.Sql

Public Class CommonCatalog
    Implements ICommonCatalog, IInitialize, IDataModel, IAICatalog

    Public Property DefaultFilterTypeForColumns As FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
    Public Overridable Property Name As String Implements ICommonCatalog.Name
    Public Property Guid As String Implements ICommonCatalog.Guid
    Public Property DataSource As Sql.IDataSource Implements ICommonCatalog.DataSource
    Public Property Tables As List(Of Sql.ITable) Implements ICommonCatalog.Tables
    Public Property Joins As List(Of Sql.IJoin) Implements ICommonCatalog.Joins
    Public Property Authorizations As IEnumerable(Of Sql.IAuthorization) Implements ICommonCatalog.Authorizations
    Public Overridable Property Items As IEnumerable(Of Sql.IBusinessItem) Implements ICommonCatalog.Items
    Public Property TableFilter As String Implements ICommonCatalog.TableFilter
    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
    ''' <summary>
    ''' Connection mode and local authentication default here, so a new catalog has both set before
    ''' any deserialization or Initialize call.
    ''' </summary>
    Public Sub New()
        ConnectionMode = Common.ConnectionMode.Default
        LocalAuthenticationMode = SydadexAuthenticationMode.Windows
    End Sub
    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
    Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ICommonCatalog.LocalAuthenticationMode
    Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines
    Public Property ShowWarningMessage As Boolean Implements ICommonCatalog.ShowWarningMessage
    Public Property WarningMessage As ApplicationMessageDefinition Implements ICommonCatalog.WarningMessage
    Public Property LoadsLogQuery As Sql.IQueryStatement Implements ICommonCatalog.LoadsLogQuery
    Private _User As AuthenticatedUser
    Public Overloads Property User As AuthenticatedUser Implements ICommonCatalog.User
        Get
            ' An explicitly assigned user wins, and otherwise the user comes from the local
            ' authentication mode; assigning Nothing brings back that fallback.
            Return If(_User, LocalAuthenticationMode.User)
        End Get
        Set(value As AuthenticatedUser)
            _User = value
        End Set
    End Property
    Private Overloads ReadOnly Property ModelTables As IEnumerable(Of ITableModel) Implements IDataModel.Tables
        Get
            ' Cast is lazy, so every table must also be an ITableModel, or enumeration fails with
            ' an invalid cast at the point of use.
            Return Tables.Cast(Of ITableModel)
        End Get
    End Property
    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.Views
        Get
            Return _Views
        End Get
        Set(value As IEnumerable(Of CatalogViewBase))
            _Views = value
            ' The loop reads the property after the field is assigned, so it initializes the newly
            ' set views with this catalog.
            For Each cv In Views.EmptyIfNull
                cv.Initialize(Me)
            Next
        End Set
    End Property
    Public ReadOnly Iterator Property AllViews As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.AllViews
        Get
            ' A new CustomCatalogView is built on every enumeration and always comes first, so the
            ' sequence is never empty even when Views is unset.
            Yield New CustomCatalogView(Me)
            For Each x In Views.EmptyIfNull
                Yield x
            Next
        End Get
    End Property
    Private _Views As IEnumerable(Of CatalogViewBase)

    Private ReadOnly Property DataModelItems As IEnumerable(Of IAIBusinessItem) Implements IAICatalog.Items
        Get
            ' Unlike the empty-array default given to Parameters, an unset Items gives Nothing
            ' here, not an empty sequence.
            If Items IsNot Nothing Then
                Return Items.Cast(Of IAIBusinessItem)
            End If
            Return Nothing
        End Get
    End Property

    Public Overridable Sub Initialize(opt As Sql.InitializationOptions) Implements IInitialize.Initialize
        ' Catalog initialization runs first, and Parameters then defaults to an empty array so
        ' later callers can enumerate it without null checks.
        Me.InitializeCatalog()
        If Parameters Is Nothing Then Parameters = New Parameter() {}
        ' The null-conditional passes Nothing as the minimum version when no server endpoints are
        ' configured.
        EntryAssembly.CheckSupportedVersion(ServerEndpoints?.BellaLinMinimumSupportedVersion)
        Me.DiscardNotUsedTranslations()
    End Sub
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements IInitialize.OnParametersUpdated
    End Sub
    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Me.WriteDocumentationFor(Me, text)
    End Sub

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Return Items.OfType(Of IDocumentableTreeItem)
    End Function
    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        Return Nothing
    End Function
    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        If Me.ExistsDocumentation() Then
            Return True
        Else
            ' The catalog's own documentation is checked first, and otherwise any documented
            ' business item makes the catalog count as documented.
            Return Me.AllItems(Of Sql.IBusinessItem).Any(Function(item As ICommonBusinessItem) item.IsDocumented)
        End If
    End Function
    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Me.ReadDocumentationOf(Me)
    End Function
End Class
<SerializationPriority(SerializationPriorities.Highest)>
Public Class LinkedQuery : Inherits Query : Implements ILinkedQuery
    Public Property LinkedQueries As LinkedQueries Implements ILinkedQuery.LinkedQueries
    Public Property Parent As LinkedQuery Implements ILinkedQuery.Parent
    Private _Items As IEnumerable(Of ILinkedQuery)
    Public Property Items As IEnumerable(Of ILinkedQuery) Implements ILinkedQuery.Items
        Get
            Return _Items
        End Get
        Set(value As IEnumerable(Of ILinkedQuery))
            ' Each child gets this query as Parent before the collection is stored; the lambda's
            ' parameter type means each element is treated as a LinkedQuery.
            value.EmptyIfNull.ForEach(Sub(lq As LinkedQuery) lq.Parent = Me)
            _Items = value
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(query As IQuery) 'Copy generator
        If query Is Nothing Then Exit Sub
        ' The copy is made by serializing the source and deserializing it into this new instance;
        ' a null source leaves a default, empty query.
        Dim sq = query.SydadexSerialize
        sq?.SydadexDeserializeInto(Me)
    End Sub

    Public Sub New(cat As ICommonCatalog, sql As String)
        MyBase.New(cat, sql)
    End Sub
    Public Function ParentKeys() As IEnumerable(Of QueryColumn)
        ' Key columns are collected from ancestors, nearest parent first; if parent P has key PId
        ' and grandparent G has key GId, the result is PId, GId.
        Return AllParents.SelectMany(Function(parent) parent.Columns, Function(parent, c) New With {parent, c}).Where(Function(a) a.c.IsKey).Select(Function(a) a.c).ToList
    End Function
    Public Iterator Function AllParents() As IEnumerable(Of LinkedQuery)
        ' The walk climbs the Parent chain one level per recursion and yields nothing for a root
        ' query.
        If Parent IsNot Nothing Then
            Yield Parent
            For Each p In Parent.AllParents()
                Yield p
            Next
        End If
    End Function
    Protected Overrides Function OverrideColumnsOnSelectClause() As IEnumerable(Of QueryColumn)
        ' Ancestor keys come before the query's own columns: a child with columns A and B under P
        ' and G selects PId, GId, A, B, so its rows can be matched to their parents.
        Return ParentKeys().Concat(Columns)
    End Function
    Public Overrides Function RenreVo() As String
        ' The text is first rendered without GUIDs from the linked-query predicates, a parameter
        ' header is attached, and only then does the catalog add GUIDs to the result.
        Dim result = RenreVoSinGuids(LinkedQueries?.Predicates?.Cast(Of PredicateBase))
        result = ExtensionesDeParameter.AttachHeaderTo(ParameterDependent?.Parameters?.EmptyIfNull, result)
        Return Catalog.AddGuids(result)
    End Function

End Class
