' Base for displays that render markup and script from a query result; both render methods return
' Nothing unless a subclass overrides them.
Imports System.Data
Imports Sydadex.Sql

Public MustInherit Class HtmlDisplay

    Public Property Catalog As ICommonCatalog
    Public Property DataSource As IQueryStatement
    Public Overridable Function GetContent() As XElement
        Return Nothing
    End Function
    Public Overridable Function GetScript() As String
        Return Nothing
    End Function
    ''' <summary>
    ''' Each instance gets its own Id when created, and subclasses use it as the element id.
    ''' </summary>
    Public Property Id As String = Maths.CreateGuid(8)

    Public Property DataTable() As DataTable
        Get
            ' The query runs on the first read and its result is cached. Assigning a table skips
            ' the query, so Catalog and DataSource are needed only when no table was set.
            If Me._DataTable Is Nothing Then
                Dim context = Me.Catalog.EngineContext
                Me._DataTable = Me.DataSource.ExecuteQuery(context)
            End If
            Return Me._DataTable
        End Get
        Set(ByVal value As DataTable)
            Me._DataTable = value
        End Set
    End Property
    Private _DataTable As DataTable

End Class
