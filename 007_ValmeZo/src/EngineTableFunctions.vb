' Builds DataTable results for table functions from several sources: CSV text (flat or
' hierarchical), an HTML table, reflection over engine action types, or a database schema. Both
' CSV functions inherit CsvTableFunctionBase, whose CSV method resolves the text. They then copy
' their settings onto a CsvToTableBuilder and return its Table. Both action listings call
' ActionTypes, so they enumerate the same sorted set of types. Schema lookup needs the context to
' be an EngineContext with a connection.
Imports System.Xml.Linq
Imports Sydadex.Sql
<Name("Sydadex$Csv")>
Class CsvTableFunction
    Inherits CsvTableFunctionBase
    Implements ITableFunction

    Public Property Separator As String
    Public Property WithColumnNames As Boolean = True
    Public Property IndexColumnName As String
    Public Property ParentIndexColumnName As String


    Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim csvText = CSV(context)
        Dim builder = New CsvToTableBuilder(csvText) With {
            .WithColumnNames = WithColumnNames,
            .Separator = Separator,
            .IndexColumnName = IndexColumnName,
            .ParentIndexColumnName = ParentIndexColumnName
        }
        Return builder.Table
    End Function
End Class
Class CsvTableFunctionBase
    <Index(0)>
    Public Property FileName As String
    Public Property Data As String

    ''' <summary>
    ''' Data takes precedence over FileName. When both are Nothing, the exception names both
    ''' parameters so the caller knows either one is accepted.
    ''' </summary>
    Function CSV(context As ISharedContext) As String
        If [Data] IsNot Nothing Then
            Return [Data]
        ElseIf FileName IsNot Nothing Then
            ' The replaced path is stored back into the FileName property, so a later call starts
            ' from the already replaced value rather than the original text.
            FileName = FileName?.Replace(context)
            Return FileName.ToFileLocation.ReadAllText
        Else
            Throw New SydadexException(String.Format(Language.Literals.TheFunctionParameterRequiresTheArgumentParameterOrParameter, Me.GetType().GetName, "FileName", "Data"))
        End If
    End Function
End Class

<Name("Sydadex$HierarchicalCsv")>
Class HierarchicalCsvTableFunction
    Inherits CsvTableFunctionBase
    Implements ITableFunction

    Public Property Separator As String
    Public Property WithColumnNames As Boolean = True
    ''' <summary>
    ''' These defaults give the hierarchical output named helper columns even when the caller sets
    ''' none. Only IdColumnName starts as Nothing.
    ''' </summary>
    Public Property IndexColumnName As String = "Index"
    Public Property ParentIndexColumnName As String = "ParentIndex"
    Public Property LevelColumnName As String = "Level"
    Public Property IndexHierarchyColumnName As String = "IndexHierarchy"
    Public Property IdHierarchyColumnName As String = "IdHierarchy"
    Public Property IdColumnName As String
    Public Property ParentIdColumnName As String = "Parent"


    Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim csvText = CSV(context)
        Dim builder = New CsvToTableBuilder(csvText) With {
            .WithColumnNames = WithColumnNames,
            .Separator = Separator,
            .IndexColumnName = IndexColumnName,
            .ParentIndexColumnName = ParentIndexColumnName,
            .LevelColumnName = LevelColumnName,
            .IndexHierarchyColumnName = IndexHierarchyColumnName,
            .IdColumnName = IdColumnName,
            .ParentIdColumnName = ParentIdColumnName
        }
        ' The id hierarchy column name is passed only when an id column is configured. Otherwise
        ' the builder keeps whatever value it already had for that setting.
        If IdColumnName IsNot Nothing Then builder.IdHierarchyColumnName = IdHierarchyColumnName
        Return builder.Table
    End Function
End Class

<Name("Sydadex$HtmlTable")>
Public Class HtmlTableFunction
    Implements ITableFunction

    <Index(0)>
    Public Property Location As String

    <Index(1)>
    Public Property Index As Integer = 0

    Function Table(config As ISharedContext) As DataTable Implements ITableFunction.Table
        Return GetDataTable(Location.ToFileLocation.ReadAllText.ToXDocument, Index)
    End Function

    Shared Function GetDataTable(doc As XDocument, tableIndex As Integer) As DataTable
        ' tableIndex is zero-based: with index 1, Skip(1) passes the first table and returns the
        ' second. An index past the last table yields Nothing and raises TableNotFound.
        Dim tableElement = doc.GetDescendants("table").Skip(tableIndex).FirstOrDefault()
        If tableElement Is Nothing Then Throw New SydadexException(Language.Literals.TableNotFound)
        Return GetDataTable(tableElement)
    End Function

    Shared Function GetDataTable(tableElement As XElement) As DataTable
        ' Header cells are gathered from every descendant th, not just the first row. Each th's
        ' text becomes one column name.
        Dim headers = tableElement.GetDescendants("th").ToList
        Dim r = New DataTable
        Dim hasHeaders = False

        If headers.IsNotNullOrEmpty Then
            hasHeaders = True
            For Each h In headers
                r.Columns.Add(h.Value)
            Next
        Else
            ' Without th cells, the column count comes from the td cells of the first tr. For
            ' example, three cells give columns "Column 1" to "Column 3".
            Dim firstTr = tableElement.GetDescendant("tr")
            If firstTr IsNot Nothing Then
                Dim cells = firstTr.GetDescendants("td").Count
                For i = 1 To cells
                    r.Columns.Add(String.Format("Column {0}", i).NoTranslate)
                Next
            End If
        End If

        Dim i2 = 0
        For Each tr In tableElement.GetDescendants("tr")
            ' When headers were found, the first tr is skipped on the assumption that it holds the
            ' th cells.
            If i2 = 0 AndAlso hasHeaders Then
            Else
                Dim values = tr.GetDescendants("td").Select(Function(td) CObj(td.Value)).ToArray
                ' A row with more td values than there are columns makes Rows.Add throw. A row
                ' with fewer values leaves the remaining columns empty.
                r.Rows.Add(values)
            End If
            i2 += 1
        Next

        Return r
    End Function
End Class


<Name("Sydadex$Actions")>
Friend Class ActionsTableFunction
    Implements ITableFunction

    Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim r As New DataTable
        r.AddColumn(Of String)("Name")
        r.AddColumn(Of String)("TypeName")
        r.AddColumn(Of String)("Category")
        r.AddColumn(Of String)("HasDataProperty")

        For Each t In ActionTypes()
            ' HasDataProperty is added to a String column, so the DataTable converts the value to
            ' text.
            r.Rows.Add(t.SdlName.EncorchetaSiToca, t.Name, t.GetCategory, t.HasDataProperty)
        Next
        Return r
    End Function

    Public Shared Function ActionTypes() As IEnumerable(Of Type)
        ' Only types inheriting EngineAction are kept, ordered by SdlName. The listing and its
        ' property listing therefore show types in the same order.
        Return CurrentDomain.AllSdlTypes.Where(Function(t) t.Inherits(Of EngineAction)).OrderBy(Function(t) t.SdlName)
    End Function
End Class

<Name("Sydadex$ActionProperties")>
Friend Class ActionPropertiesTableFunction
    Implements ITableFunction

    Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim r As New DataTable
        r.AddColumn(Of String)("Name")
        r.AddColumn(Of String)("TypeName")
        r.AddColumn(Of String)("PropertyName")
        r.AddColumn(Of String)("PropertyType")

        For Each t In ActionsTableFunction.ActionTypes
            ' Each serializable property of each action type produces one row. An action type
            ' without such properties contributes no rows.
            For Each p In t.GetSerializableProperties
                r.Rows.Add(t.SdlName.EncorchetaSiToca, t.Name, p.Name, p.PropertyType.HumanName)
            Next
        Next

        Return r
    End Function
End Class

<Name("Sydadex$GetSchema")>
Public Class GetSchemaTableFunction
    Implements ITableFunction

    <Index(0)>
    Public Property Name As String
    Public Property Query As IQueryStatement

    Function Table(engine As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim engineLogger = engine.Logger
        ' A context that is not an EngineContext gives Nothing here, which is reported as a
        ' NullReferenceException.
        Dim conn = TryCast(engine, EngineContext)?.Connection
        If conn Is Nothing Then Throw New NullReferenceException("Connection")
        ' Query takes precedence over Name. With no query, an empty or missing Name returns the
        ' schema of all tables instead of a single one.
        If Query IsNot Nothing Then
            Dim sql = Query.RenreVo
            Return conn.GetSchemaTable(sql, DirectCast(engine, EngineContext))
        Else
            If Name.IsNullOrEmpty() Then
                Return conn.GetAllTablesSchemaDataTable(engineLogger)
            Else
                Return conn.GetSchemaDataTable(Name, engineLogger)
            End If
        End If
    End Function
End Class
