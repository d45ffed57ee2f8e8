' Holds a catalog's configuration (tables, joins, business items, views, data source, languages,
' endpoints) and exposes it through several catalog interfaces. Two getters derive their values:
' DataSource pushes the catalog's Dialect onto the source each time it is read, and User falls
' back to the authentication mode's user. Initialize must run before Parameters can be relied on
' to be non-Nothing. The documentation members treat the catalog as the root of a tree whose
' children are its items.
Imports Sydadex.Sql

Public Class CommonCatalog
  Implements ICommonCatalog, Sydadex.Sql.IInitialize, IDataModel, IAICatalog

#Region "Properties"

#Region "Configuration at SydadexAdmin"

  Public Property DefaultFilterTypeForColumns As Sydadex.Sql.FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
  Public Overridable Property Name As String Implements IDataModel.Name, ICatalog.Name, IAICatalog.Name
  Public Property Guid As String Implements ICatalog.Guid, IAICatalog.Guid

  Public Property DataSource As Sydadex.Sql.IDataSource Implements ICatalog.DataSource
    Get
      ' Dialect is re-applied on every read, so a Dialect changed after the source was assigned
      ' still reaches it. Any exception from reaching or setting the inner source is discarded,
      ' and the outer source is still returned.
      If _DataSource IsNot Nothing Then
        _DataSource.Dialect = Dialect
        Try
          _DataSource.ActualDatasource().Dialect = Dialect
        Catch ex As Exception
        End Try
      End If
      Return _DataSource
    End Get
    Set(value As Sydadex.Sql.IDataSource)
      ' The value is stored unchanged; the dialect is applied only when the getter runs.
      _DataSource = value
    End Set
  End Property
  Private _DataSource As Sydadex.Sql.IDataSource

  Public Property Tables As List(Of Sydadex.Sql.ITable) Implements ICatalog.Tables
  Public Property Joins As List(Of Sydadex.Sql.IJoin) Implements ICatalog.Joins
  Public Property Authorizations As IEnumerable(Of Sydadex.Sql.IAuthorization) Implements ICatalog.Authorizations

  Public Property Items As IEnumerable(Of Sydadex.Sql.IBusinessItem) Implements ICatalog.Items

  Public Property TableFilter As String Implements ICommonCatalog.TableFilter

  Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage

  Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages

  Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters

  Public Property Dialect As Sydadex.Sql.SqlDialect Implements ICatalog.Dialect

  Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl

  Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation

  Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints

  Public Property ConnectionMode As ConnectionMode = ValmeZo.ConnectionMode.Default Implements ICommonCatalog.ConnectionMode

  Public Property CustomConnection As Sydadex.Sql.IDataSource Implements ICommonCatalog.CustomConnection

  Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection

  ''' <summary>
  ''' Windows is the default, and this mode supplies the User fallback.
  ''' </summary>
  Public Property LocalAuthenticationMode As SydadexAuthenticationMode = SydadexAuthenticationMode.Windows Implements ICommonCatalog.LocalAuthenticationMode

  Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ShowWarningMessage As Boolean Implements ICommonCatalog.ShowWarningMessage
    Public Property WarningMessage As ApplicationMessageDefinition Implements ICommonCatalog.WarningMessage

  Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot

  Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

#End Region

  Public Property User As AuthenticatedUser Implements ICommonCatalog.User
    Get
      ' If(a, b) returns the explicit user when one is set, else the mode's user. Setting Nothing
      ' restores the fallback.
      Return If(_User, LocalAuthenticationMode.User)
    End Get
    Set(value As AuthenticatedUser)
      _User = value
    End Set
  End Property
  Private _User As AuthenticatedUser

#End Region

  Private ReadOnly Property IDataModel_Tables As IEnumerable(Of ITableModel) Implements IDataModel.Tables
    Get
      ' Cast is lazy: a table that does not implement ITableModel fails only when enumerated, and
      ' Nothing for Tables makes Cast throw.
      Return Me.Tables.Cast(Of ITableModel)
    End Get
  End Property

  Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.Views
    Get
      Return _Views
    End Get
    Set(value As IEnumerable(Of CatalogViewBase))
      _Views = value
      ' Only views present when the property is set are initialized against this catalog; views
      ' added to the collection later are not. Nothing is also accepted.
      For Each cv In Views.EmptyIfNull
        cv.Initialize(Me)
      Next
    End Set
  End Property
  Private _Views As IEnumerable(Of CatalogViewBase)

  ''' <summary>
  ''' Views are yielded lazily in a fixed order: the catalog-wide view, then configured views,
  ''' flagged tables and flagged items. For example, 2 views and 1 flagged table out of 3 give 4
  ''' views before any items. New CatalogView objects are built on each enumeration.
  ''' </summary>
  Public ReadOnly Iterator Property AllViews As IEnumerable(Of ICatalogView)
    Get
      Yield New CatalogView(DirectCast(Me, ICommonCatalog))
      For Each v In Views.EmptyIfNull
        Yield v
      Next
      ' The typed loop variable casts each table, so a table that is not an ICommonTable throws
      ' during enumeration.
      For Each t As ICommonTable In Tables.EmptyIfNull
        If t.ShowAsView Then
          Yield New CatalogView(t)
        End If
      Next
      For Each i As ICommonBusinessItem In Me.AllItems
        If i.ShowAsView Then
          Yield New CatalogView(i)
        End If
      Next
    End Get
  End Property

  Private ReadOnly Property IAICatalog_Items() As IEnumerable(Of IAIBusinessItem) Implements IAICatalog.Items
    Get
      ' The null-conditional operator yields Nothing instead of throwing when Items is unset.
      Return Items?.Cast(Of IAIBusinessItem)()
    End Get
  End Property

#Region "Initialization"

  Public Overridable Sub Initialize(opt As Sydadex.Sql.InitializationOptions) Implements Sydadex.Sql.IInitialize.Initialize
    Me.InitializeCatalog

    ' This runs after InitializeCatalog, so later readers can enumerate Parameters without a null
    ' check.
    If Me.Parameters Is Nothing Then
      Me.Parameters = {}
    End If


    ' When ServerEndpoints is Nothing, the check receives Nothing as the minimum version.
    EntryAssembly.CheckSupportedVersion(Me.ServerEndpoints?.BellaLinMinimumSupportedVersion)

    Me.DiscardNotUsedTranslations()
  End Sub

  Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
  End Sub

#End Region

#Region "Documentation Validation"

  Public Sub WriteDocumentation(text As String) Implements IDocumentableTreeItem.WriteDocumentation
    ' The catalog passes itself as the target, so its own entry is written.
    Me.WriteDocumentationFor(Me, text)
  End Sub

  Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
    ' Items that do not implement IDocumentableTreeItem are skipped; Nothing for Items makes
    ' OfType throw.
    Return Me.Items.OfType(Of IDocumentableTreeItem)()
  End Function

  Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
  	' Nothing marks the catalog as the root of the documentation tree.
  	Return Nothing
  End Function

  Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
    ' OrElse stops at the catalog's own documentation. Otherwise one documented item is enough,
    ' and CType throws for an item that is not IDocumentable.
    Return (Me.ExistsDocumentation() OrElse Me.AllItems.Any(Function(item As ICommonBusinessItem) CType(item, IDocumentable).IsDocumented()))
  End Function

  Public Function ReadDocumentation() As String Implements IDocumentableTreeItem.ReadDocumentation
    Return Me.ReadDocumentationOf(Me)
  End Function

#End Region

End Class
