' Defines two catalogs. CommonCatalog is a plain property holder filled in from outside and
' finished by Initialize. CubeCatalog builds its tables and business items from a Cube.
' CubeBusinessItem turns each cube item into a SQL expression by matching it to a column of the
' cube's full join query, wraps measures in sum, and recurses into subitems. CubeCatalog must set
' FullJoinQuery and Tables before it creates items, since every CubeBusinessItem reads both.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class CommonCatalog
    Implements ICommonCatalog
    Implements IInitialize

    Public Sub Initialize() Implements IInitialize.Initialize
        Me.InitializeCatalog()
        ' Parameters gets its empty default only after InitializeCatalog has run, so callers can
        ' enumerate it without a null check.
        If Me.Parameters Is Nothing Then Me.Parameters = {}
    End Sub

    ''' <summary>
    ''' Parameter updates are accepted here but change nothing in this catalog.
    ''' </summary>
    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICatalog.OnParametersUpdated

    End Sub

    Public Property DefaultFilterTypeForColumns As FilterType Implements ICatalog.DefaultFilterTypeForColumns

    Public Property Name As String Implements ICatalog.Name

    Public Property Guid As String Implements ICatalog.Guid
    Public Property DataSource As IDataSource Implements ICatalog.DataSource
    Public Property Tables As List(Of ITable) Implements ICatalog.Tables
    Public Property Snowflakes As IEnumerable(Of ISnowflake) Implements ICatalog.Snowflakes
    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations
    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
    Public Property TableFilter As String Implements ICatalog.TableFilter
    Public Property DefaultLanguage As Globalization.CultureInfo Implements ICatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Globalization.CultureInfo) Implements ICatalog.SecondaryLanguages
    Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters
    Public Property Dialect As SqlDialect Implements ICatalog.Dialect
End Class

''' <summary>
''' A standard cube browser Catalog
''' </summary>
<SerializationPriority(SerializationPriorities.High)>
Partial Public Class CubeCatalog
    Implements ICommonCatalog

    Public Property Items As IEnumerable(Of IBusinessItem) Implements ICatalog.Items
    Public Property DataSource As IDataSource Implements ICatalog.DataSource
    Public Property Dialect As SqlDialect Implements ICatalog.Dialect

    Public Property Guid As String Implements ICatalog.Guid

    Public Property Name As String Implements ICatalog.Name

    Public Property Snowflakes As IEnumerable(Of ISnowflake) Implements ICatalog.Snowflakes
    Public Property Tables As List(Of ITable) Implements ICatalog.Tables

    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements ICatalog.Authorizations
    Public Property Joins As List(Of IJoin) Implements ICatalog.Joins
    Public Sub New(cube As Cube)
        DefaultFilterTypeForColumns = FilterType.All
        ' FullJoinQuery and Tables are assigned before Items on purpose: the CubeBusinessItem
        ' constructor reads catalog.FullJoinQuery and catalog.Tables.Count.
        FullJoinQuery = cube.FullJoinQuery
        Name = cube.SourceCatalog.Name
        DataSource = cube.Connection
        ' Each atomic query becomes one CubeTable linked back to this catalog, and ToList fixes
        ' the count that item construction checks.
        Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        Items = cube.CubeItems.Select(Of CubeBusinessItem)(Function(cubeItem) New CubeBusinessItem(Me, cubeItem)).ToList
        ' InitializeCatalog runs last, once tables and items exist.
        Me.InitializeCatalog
    End Sub


    Public Property DefaultFilterTypeForColumns As FilterType Implements ICatalog.DefaultFilterTypeForColumns

    Public Property TableFilter As String Implements ICatalog.TableFilter

    Public Property DefaultLanguage As Globalization.CultureInfo Implements ICatalog.DefaultLanguage
    Public Property SecondaryLanguages As IEnumerable(Of Globalization.CultureInfo) Implements ICatalog.SecondaryLanguages

    Public Property Parameters As IEnumerable(Of Parameter) Implements ICatalog.Parameters

    Public Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter)) Implements ICatalog.OnParametersUpdated

    End Sub
End Class

<SerializationPriority(SerializationPriorities.High)>
Partial Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim expressionText As String
            ' The first query column whose alias matches the item name by EsIgualA is taken; with
            ' no match, construction stops with CubeWithUnknownColumnsExceptionMessage.
            Dim column = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If column Is Nothing Then Throw New CronoException(CubeWithUnknownColumnsExceptionMessage)
            ' With a single table, the name is qualified by that table's alias. For example, alias
            ' t and item Amount give t.Amount, after EncorchetaSiToca is applied to the name.
            If catalog.Tables.Count = 1 Then
                expressionText = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                ' With several tables, a measure reuses the matched column's whole expression. Any
                ' other item is qualified by the alias of the first table that expression uses,
                ' and First throws if the expression uses none.
                If cubeItem.IsMeasure Then
                    expressionText = $"{column.Expression.ToString}"
                Else
                    expressionText = $"{CStr(column.Expression.TablesUsed.First.TableAlias)}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If
            ' Measures become aggregates. In the single-table example above, t.Amount becomes
            ' sum(t.Amount).
            If cubeItem.IsMeasure Then
                expressionText = $"sum({expressionText})"
            End If

            ' The built text is parsed into the item's Definition, with Nothing passed as
            ' ToExpression's argument.
            Me.Definition = expressionText.ToExpression(Nothing)

        End If
        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Format
        End If
        ' Subitems are built recursively against the same catalog, giving a tree of items that
        ' shares one FullJoinQuery and one table list.
        If cubeItem.Subitems IsNot Nothing Then Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
    End Sub

End Class

