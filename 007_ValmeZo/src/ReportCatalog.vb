' Presents a dashboard's view of a catalog by wrapping an existing ICommonCatalog. Most catalog
' settings are read straight from the wrapped catalog, and assigning them throws
' NotImplementedException. The constructor stores the dashboard and the wrapped catalog, then
' hands this wrapper to each of the dashboard's user business items through SetCatalog. Items adds
' the dashboard's user-item container to the wrapped catalog's items. The documentation members
' treat the wrapper as the root of the documentation tree and pass the wrapper itself as the item
' whose text is read or written.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.VeryLow)>
Partial Public Class ReportCatalog
    Implements ICommonCatalog

    ''' <summary>
    ''' Each forwarding getter reads the wrapped catalog at call time, so a read returns whatever
    ''' that catalog holds at that moment rather than a value captured when the wrapper was built.
    ''' </summary>
    Public Property DataSource As IDataSource Implements ICommonCatalog.DataSource
        Get
            Return Me.OriginalCatalog.DataSource
        End Get
        Set(value As IDataSource)
            Throw New NotImplementedException
        End Set
    End Property

    Public Property Dialect As SqlDialect Implements ICommonCatalog.Dialect
        Get
            Return Me.OriginalCatalog.Dialect
        End Get
        Set(value As SqlDialect)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property Guid As String Implements ICommonCatalog.Guid
        Get
            Return Me.OriginalCatalog.Guid
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property Name As String Implements ICommonCatalog.Name
        Get
            Return Me.OriginalCatalog.Name
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property Tables As List(Of ITable) Implements ICommonCatalog.Tables
        Get
            Return Me.OriginalCatalog.Tables
        End Get
        Set(value As List(Of ITable))
            Throw New NotImplementedException
        End Set
    End Property
    ''' <summary>
    ''' Unlike its neighbours, this is an auto-property stored on the wrapper itself: it starts as
    ''' Nothing and is not taken from the wrapped catalog.
    ''' </summary>
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonCatalog.Authorizations
    Public Property Joins As List(Of IJoin) Implements ICommonCatalog.Joins
        Get
            Return Me.OriginalCatalog.Joins
        End Get
        Set(value As List(Of IJoin))
            Throw New NotImplementedException
        End Set
    End Property
    Public Property DefaultFilterTypeForColumns As FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
        Get
            Return Me.OriginalCatalog.DefaultFilterTypeForColumns
        End Get
        Set(value As FilterType)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property TableFilter As String Implements ICommonCatalog.TableFilter
        Get
            Return Me.OriginalCatalog.TableFilter
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
        Get
            Return Me.OriginalCatalog.DefaultLanguage
        End Get
        Set(value As Languages)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
        Get
            Return Me.OriginalCatalog.SecondaryLanguages
        End Get
        Set(value As IEnumerable(Of Languages))
            Throw New NotImplementedException
        End Set
    End Property

    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
        Get
            Return Me.OriginalCatalog.Parameters
        End Get
        Set(value As IEnumerable(Of Parameter))
            Throw New NotImplementedException
        End Set
    End Property
    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
        Get
            Return Me.OriginalCatalog.DocumentationUrl
        End Get
        Set(value As Uri)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
        Get
            Return Me.OriginalCatalog.DocumentationLocation
        End Get
        Set(value As IDirectoryLocation)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
        Get
            Return Me.OriginalCatalog.ServerEndpoints
        End Get
        Set(value As ServerEndpoints)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
        Get
            Return Me.OriginalCatalog.ConnectionMode
        End Get
        Set(value As ConnectionMode)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
        Get
            Return Me.OriginalCatalog.CustomConnection
        End Get
        Set(value As IDataSource)
            Throw New NotImplementedException
        End Set
    End Property
    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
        Get
            Return Me.OriginalCatalog.MakeDirectConnection
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException
        End Set
    End Property

    ''' <summary>
    ''' ApiEnabled, ApiResourceRoot and Routines are likewise kept on the wrapper, start as False or
    ''' Nothing, and can be assigned without touching the wrapped catalog.
    ''' </summary>
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled
    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot
    Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

    ''' <summary>
    ''' Both fields are assigned before the user items are visited, so the wrapper passed to
    ''' SetCatalog already answers its forwarding members; the dashboard must not be Nothing, since
    ''' its UserBusinessItems is read at once.
    ''' </summary>
    Public Sub New(dashboard As Dashboard, originalCatalog As ICommonCatalog)
        Me.Dashboard = dashboard
        Me.OriginalCatalog = originalCatalog
        If Not Me.Dashboard.UserBusinessItems.IsNullOrEmpty Then
            ' SelectMany joins the AllBusinessItems of every top-level user item into one list;
            ' each result is cast with DirectCast, so any item there that is not a
            ' UserBusinessItem raises InvalidCastException.
            Me.Dashboard.UserBusinessItems.SelectMany(Function(ubi As IBusinessItem) ubi.AllBusinessItems).ToList.ForEach(Sub(bi) DirectCast(bi, UserBusinessItem).SetCatalog(Me))
        End If
    End Sub

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
        Get
            If Me.Dashboard.UserBusinessItems.IsNullOrEmpty Then
                Return Me.OriginalCatalog.Items
            Else
                ' With user items present, the container is appended as one extra element, not its
                ' children: a wrapped catalog with 3 items and a dashboard with 2 user items
                ' yields 4 items, the last being UserBusinessItemsContainer.
                Return Me.OriginalCatalog.Items.Concat(New IBusinessItem() {Me.Dashboard.UserBusinessItemsContainer})
            End If
        End Get
        Set(value As IEnumerable(Of IBusinessItem))
            Throw New NotImplementedException
        End Set
    End Property

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
    End Sub

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        ' Cast is lazy, so an item that does not implement ICommonBusinessItem fails only when the
        ' sequence is enumerated, not when this method returns.
        Return Me.Items.Cast(Of ICommonBusinessItem)
    End Function
    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' Nothing marks the catalog as the top of the documentation tree; no container sits above
        ' it.
        Return Nothing
    End Function
    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' OrElse short-circuits, so the items are scanned only when the catalog has no
        ' documentation of its own, and Any stops at the first documented item.
        Return Me.ExistsDocumentation() OrElse Me.AllItems.Any(Function(item) DirectCast(item, ICommonBusinessItem).IsDocumented)
    End Function

    ''' <summary>
    ''' Holds the wrapped catalog; every forwarding getter and the base part of Items read through
    ''' this field.
    ''' </summary>
    Private originalCatalog As ICommonCatalog
    Public ReadOnly Property Dashboard As Dashboard
    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        ' The wrapper is passed as the item, so its documentation is read through it rather
        ' than through the original catalog.
        Return Me.ReadDocumentationOf(Me)
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        ' Mirrors ReadDocumentation by passing the wrapper as the item, so text written here is
        ' the text read back there.
        Me.WriteDocumentationFor(Me, text)
    End Sub
    ''' <summary>
    ''' These five are auto-properties held by the wrapper, not forwarded, so a new wrapper reports
    ''' Nothing or False for them whatever the wrapped catalog holds.
    ''' </summary>
    Public Property LocalAuthenticationMode As SydadexAuthenticationMode Implements ICommonCatalog.LocalAuthenticationMode
    Public Property ShowWarningMessage As Boolean Implements ICommonCatalog.ShowWarningMessage
    Public Property WarningMessage As ApplicationMessageDefinition Implements ICommonCatalog.WarningMessage
    Public Property User As AuthenticatedUser Implements ICommonCatalog.User
    Public Property Views As IEnumerable(Of CatalogViewBase) Implements ICommonCatalog.Views
End Class
