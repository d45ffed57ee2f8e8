' Presents an existing catalog together with a dashboard's user-defined business items as one
' catalog. Almost every property reads through to the wrapped catalog, and those delegating
' setters throw NotImplementedException, so the wrapper is read-only for them. Authorizations,
' ApiEnabled, ApiResourceRoot and Routines are the exception: they are stored on the wrapper
' itself. Items adds the dashboard's user item container to the wrapped catalog's items. The
' constructor hands this wrapper to every user business item, so those items reach the combined
' view rather than the bare original catalog.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' It decorates a <see cref="ICommonCatalog"/> with a container for <see cref="UserBusinessItem">s.
''' </summary>
<SerializationPriority(SerializationPriorities.Dashboard)>
Partial Public Class ReportCatalog
    Implements ICommonCatalog

    ''' <summary>
    ''' Worked example: if the wrapped catalog has 3 items and the dashboard has any user items, the
    ''' getter yields 4 items, and the last one is the single container object, not the individual
    ''' user items. If the user items are null or empty, the wrapped catalog's sequence is returned
    ''' unchanged.
    ''' </summary>
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
        Get
            If Me.Dashboard.UserBusinessItems.IsNullOrEmpty Then
                Return Me.OriginalCatalog.Items
            Else
                ' Concat is lazy and the getter rebuilds it on each read, so later changes to the
                ' wrapped items or to the dashboard container show up in the next enumeration.
                Return Me.OriginalCatalog.Items.Concat(New IBusinessItem() {Me.Dashboard.UserBusinessItemsContainer})
            End If
        End Get
        Set(value As IEnumerable(Of IBusinessItem))
            ' Item lists cannot be replaced through the wrapper; any assignment raises
            ' NotImplementedException.
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property DataSource As IDataSource Implements ICatalog.DataSource
        Get
            Return Me.OriginalCatalog.DataSource
        End Get
        Set(value As IDataSource)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Dialect As SqlDialect Implements ICommonCatalog.Dialect
        Get
            Return Me.OriginalCatalog.Dialect
        End Get
        Set(value As SqlDialect)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Guid As String Implements ICommonCatalog.Guid
        Get
            Return Me.OriginalCatalog.Guid
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Name As String Implements ICommonCatalog.Name
        Get
            Return Me.OriginalCatalog.Name
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Snowflakes As IEnumerable(Of ISnowflake) Implements ICatalog.Snowflakes
        Get
            Return Me.OriginalCatalog.Snowflakes
        End Get
        Set(value As IEnumerable(Of ISnowflake))
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Tables As List(Of ITable) Implements ICatalog.Tables
        Get
            Return Me.OriginalCatalog.Tables
        End Get
        Set(value As List(Of ITable))
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' Unlike the delegating properties, this auto-property keeps its own value on the wrapper and
    ''' stays Nothing until assigned. It does not read the wrapped catalog's authorizations.
    ''' </summary>
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICommonCatalog.Authorizations

    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins
        Get
            Return Me.OriginalCatalog.Joins
        End Get
        Set(value As List(Of IJoin))
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property DefaultFilterTypeForColumns As FilterType Implements ICommonCatalog.DefaultFilterTypeForColumns
        Get
            Return Me.OriginalCatalog.DefaultFilterTypeForColumns
        End Get
        Set(value As FilterType)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property TableFilter As String Implements ICommonCatalog.TableFilter
        Get
            Return Me.OriginalCatalog.TableFilter
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property DefaultLanguage As Languages Implements ICommonCatalog.DefaultLanguage
        Get
            Return Me.OriginalCatalog.DefaultLanguage
        End Get
        Set(value As Languages)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property SecondaryLanguages As IEnumerable(Of Languages) Implements ICommonCatalog.SecondaryLanguages
        Get
            Return Me.OriginalCatalog.SecondaryLanguages
        End Get
        Set(value As IEnumerable(Of Languages))
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Parameters As IEnumerable(Of Parameter) Implements ICommonCatalog.Parameters
        Get
            Return Me.OriginalCatalog.Parameters
        End Get
        Set(value As IEnumerable(Of Parameter))
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property DocumentationUrl As Uri Implements ICommonCatalog.DocumentationUrl
        Get
            Return Me.OriginalCatalog.DocumentationUrl
        End Get
        Set(value As Uri)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property DocumentationLocation As IDirectoryLocation Implements ICommonCatalog.DocumentationLocation
        Get
            Return Me.OriginalCatalog.DocumentationLocation
        End Get
        Set(value As IDirectoryLocation)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ServerEndpoints As ServerEndpoints Implements ICommonCatalog.ServerEndpoints
        Get
            Return Me.OriginalCatalog.ServerEndpoints
        End Get
        Set(value As ServerEndpoints)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ConnectionMode As ConnectionMode Implements ICommonCatalog.ConnectionMode
        Get
            Return Me.OriginalCatalog.ConnectionMode
        End Get
        Set(value As ConnectionMode)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property CustomConnection As IDataSource Implements ICommonCatalog.CustomConnection
        Get
            Return Me.OriginalCatalog.CustomConnection
        End Get
        Set(value As IDataSource)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property MakeDirectConnection As Boolean Implements ICommonCatalog.MakeDirectConnection
        Get
            Return Me.OriginalCatalog.MakeDirectConnection
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' ApiEnabled, ApiResourceRoot and Routines are also held only by the wrapper. They default to
    ''' False or Nothing regardless of the wrapped catalog.
    ''' </summary>
    Public Property ApiEnabled As Boolean Implements ICommonCatalog.ApiEnabled

    Public Property ApiResourceRoot As IApiResource Implements ICommonCatalog.ApiResourceRoot

    Public Property Routines As IEnumerable(Of Routine) Implements ICommonCatalog.Routines

    ''' <summary>
    ''' Wraps the <paramref name="originalCatalog"/> and binds the <see cref="UserBusinessItem"/>s
    ''' of the <paramref name="dashboard"/> to this catalog.
    ''' </summary>
    ''' <param name="dashboard"></param>
    ''' <param name="originalCatalog"></param>
    Public Sub New(dashboard As Dashboard, originalCatalog As ICommonCatalog)
        ' Both references are stored before the binding loop, so the wrapper's getters already
        ' work by the time any item receives it.
        Me.Dashboard = dashboard
        Me.OriginalCatalog = originalCatalog
        ' This check skips the binding when the dashboard has no user items, including when the
        ' list is null, so SelectMany is never called on a null list.
        If Not Me.Dashboard.UserBusinessItems.IsNullOrEmpty Then
            ' Each top-level user item is expanded through AllBusinessItems, which flattens the
            ' nested items into one sequence. ToList materializes that sequence so ForEach can
            ' visit every item exactly once.
            Me.Dashboard.UserBusinessItems.SelectMany(Function(item) item.AllBusinessItems()).ToList().ForEach(
                Sub(bi As UserBusinessItem)
                    ' Binding each item to the wrapper, not the original catalog, lets the item
                    ' see the merged Items, which includes the user container.
                    bi.SetCatalog(Me)
                End Sub)
        End If
    End Sub

    ''' <summary>
    ''' The wrapper does nothing when parameters change. Parameters is read from the wrapped catalog
    ''' on every access, so no state kept here goes stale.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICommonCatalog.OnParametersUpdated
    End Sub

    Public Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        ' The cast is applied element by element during enumeration. Any item, including the user
        ' container, that is not an ICommonBusinessItem raises InvalidCastException at that point.
        Return Me.Items.Cast(Of ICommonBusinessItem)
    End Function

    Public Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' Returning Nothing marks the catalog as the root of the documentation tree.
        Return Nothing
    End Function

    Public Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
        ' The catalog counts as documented if it has its own text. Otherwise any documented item
        ' found by AllItems makes it documented, and OrElse skips the item scan when the catalog's
        ' own text exists.
        Return Me.ExistsDocumentation OrElse Me.AllItems.Any(Function(item As ICommonBusinessItem) CType(item, IDocumentable).IsDocumented)
    End Function

    Public Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        ' The wrapper passes itself as the target, so text is read for this wrapper object rather
        ' than for the wrapped catalog.
        Return Me.ReadDocumentationOf(Me)
    End Function

    Public Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        ' Writing likewise targets the wrapper itself, which keeps reads and writes on the same
        ' key.
        Me.WriteDocumentationFor(Me, text)
    End Sub
End Class
