' Lists every column of every project model as a row of a DataTable, one row per column with its
' type, key, index and reference details. Columns groups model statements by name and numbers each
' model's columns, and the Table overloads filter them by model pattern and convert them with
' ToTable. The overload taking a context first calls ResolveDataTypes, which asks the connection
' for the load query's schema and replaces the Column of untyped entries in place. The table must
' therefore be built after resolution. ModelColumn wraps an IColumn and derives every displayed
' value from it on each read.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports Sydadex.Sql

'DB///////////////////////////////////////////////////////////////////////////
<Name("Sydadex$model_columns")>
Public Class ModelColumnsSydadexView : Inherits ProjectCodeCronoView : Implements StableSydadexView

  Public Sub New()
  End Sub

  <Index(0)> Public Property Filter As String

  ''' <summary>
  ''' Builds a new table on each read. Rows are added by position in ToTable, so the order of these
  ''' columns must match the order of values there.
  ''' </summary>
  Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
      Dim t As New DataTable()
      t.AddColumn(Of String)(ModelColumnName)
      t.AddColumn(Of String)(ColumnNameColumnName)
      t.AddColumn(Of Integer)(PositionColumnName)
      t.AddColumn(Of String)(DataTypeColumnName)
      t.AddColumn(Of Boolean)(IsPrimaryKeyColumnName)
      t.AddColumn(Of Boolean)(IsKeyColumnName)
      t.AddColumn(Of Boolean)(IsNotNullColumnName)
      t.AddColumn(Of String)(IndexTypeColumnName)
      t.AddColumn(Of Boolean)(IsClusteredColumnName)
      t.AddColumn(Of String)(ReferencedModelColumnName)
      t.AddColumn(Of String)(ReferencedColumnsColumnName)
      t.AddColumn(Of String)(PathColumnName)
      t.AddColumn(Of Integer?)(LineColumnName)
      Return t
    End Get
  End Property

  ''' <summary>
  ''' Without a context no schema is queried, so columns whose statements declare no type get DBNull
  ''' in data_type.
  ''' </summary>
  Public Overrides Function Table(project As ProjectParseResult) As DataTable
    Dim patterns As New FilterPatterns(Filter)
    Return ToTable(project.ModelColumns.Where(Function(c) patterns.Matches(c.Model)))
  End Function

  Public Overrides Function Table(project As ProjectParseResult, context As TranspileContext) As DataTable
    Dim patterns As New FilterPatterns(Filter)
    ' The query is materialized once so that ResolveDataTypes updates the very ModelColumn objects
    ' that ToTable later reads.
    Dim columns As List(Of ModelColumn) = project.ModelColumns.Where(Function(c) patterns.Matches(c.Model)).ToList()
    ' The logger is Nothing when the context carries no EngineContext, and warnings are then
    ' discarded.
    Dim logger As Logger = TryCast(context?.EngineContext, EngineContext)?.Logger()

    ' Each warning pairs the statement whose schema lookup threw with its exception; the
    ' statements are filtered with the same Filter as the columns.
    For Each warning In ResolveDataTypes(columns, ModelStatementsCronoView.Filtered(project.ModelStatements, Filter), context)
      logger?.WriteWarning(String.Format(Language.Literals.TheTypesOfTheModelCouldNotBeDeducedFromParameterBetweenQuotesColonParameter, warning.Item1.Path, warning.Item2.MessageWithCode()))
    Next

    Return ToTable(columns)
  End Function

  ' Cada fila de esta vista es una columna de una sentencia del modelo
  ' Se le asigna  numeración secuencial desde 1
  Public Shared Function Columns(statements As IEnumerable(Of ProjectModel)) As List(Of ModelColumn)
    ' Grouping ignores case, so statements named "Sales" and "SALES" form one model whose
    ' positions are numbered together from 1.
    Return statements.GroupBy(Function(m) m.Name, StringComparer.OrdinalIgnoreCase).SelectMany(Function(group) ColumnsOf(group)).ToList()
  End Function

  Public Shared Function ColumnsOf(statements As IEnumerable(Of ProjectModel)) As List(Of ModelColumn)
    Dim all As List(Of ProjectModel) = statements.ToList()
    If all.Count = 0 Then Return New List(Of ModelColumn)()

    ' Every row of the group gets the main statement's name, even statements whose own name
    ' differs only in case.
    Dim model As String = ModelsSydadexView.MainStatement(all).Name
    Dim columns As New List(Of ModelColumn)()
    Dim added As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ' Load statements come first, so their columns take the lowest positions and win duplicates;
    ' OrderBy is stable, so order within each kind is kept. Example: create model (a, b) and load
    ' (b, c) give b=1, c=2, a=3.
    For Each item In all.OrderBy(Function(s) If(s.Statement.Type = InstructionType.Load, 0, 1))
      For Each column As IColumn In item.Statement.ModelColumns()
        ' Columns with empty names are skipped, and a name repeated in any case keeps only its
        ' first occurrence.
        If Not String.IsNullOrEmpty(column.Name()) AndAlso added.Add(column.Name()) Then
          ' Positions come from the running count, so they stay contiguous from 1 however many
          ' columns were skipped.
          columns.Add(New ModelColumn(model, columns.Count + 1, column, item.Path, item.Line))
        End If
      Next
    Next

    Return columns
  End Function

  ''' <summary>
  ''' Returns no warnings and changes nothing when there is no context, or when neither the context
  ''' nor its engine context has a connection.
  ''' </summary>
  Public Shared Function ResolveDataTypes(columns As IEnumerable(Of ModelColumn), statements As IEnumerable(Of ProjectModel), context As TranspileContext) As List(Of (ProjectModel, Exception))
    Dim warnings As New List(Of (ProjectModel, Exception))()
    Dim connection As IDataSource = TryCast(context?.EngineContext, EngineContext)?.Connection
    If context Is Nothing OrElse context.Connection Is Nothing AndAlso connection Is Nothing Then Return warnings
    ' The context is cloned before the engine connection is borrowed, so the caller's context
    ' keeps a null Connection.
    If context.Connection Is Nothing Then
      context = context.Clone()
      context.Connection = connection
    End If

    Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase
    Dim columnsByModel As ILookup(Of String, ModelColumn) = columns.ToLookup(Function(c) c.Model, comparer)
    For Each group In statements.GroupBy(Function(s) s.Name, comparer)
      ' The lookup yields an empty sequence for models with no listed columns, and those models
      ' are skipped.
      Dim modelColumns As List(Of ModelColumn) = columnsByModel(group.Key).ToList()
      If modelColumns.Count = 0 Then Continue For

      For Each item In group
        ' The missing set is rebuilt for each statement because an earlier statement may already
        ' have filled some types; the loop stops once all are typed.
        Dim missing As HashSet(Of String) = modelColumns.Where(Function(c) Not HasDataType(c.Column)).Select(Function(c) c.Name).ToHashSet(comparer)
        If missing.Count = 0 Then Exit For

        Dim load As IEtlStatement = ModelLoadOf(item.Statement)
        ' Only statements with a query whose own columns include a still-missing name are asked,
        ' which avoids schema lookups that could fill nothing.
        If load?.QueryStatement IsNot Nothing AndAlso item.Statement.ModelColumns().Any(Function(c) missing.Contains(c.Name())) Then
          Try
            ' Any exception here, including ToDictionary on a schema with duplicate names, becomes
            ' a warning for this statement, and the next statement is still tried.
            Dim schema As Dictionary(Of String, IColumn) = LoadColumns(load, context, modelColumns(0).Model).ToDictionary(Function(c) c.Name(), comparer)
            For Each column In modelColumns
              Dim schemaColumn As IColumn = Nothing
              ' Only untyped columns are replaced. The whole IColumn is swapped, so key,
              ' nullability and reference flags then also come from the schema column.
              If missing.Contains(column.Name) AndAlso schema.TryGetValue(column.Name, schemaColumn) Then column.Column = schemaColumn
            Next
          Catch ex As Exception
            warnings.Add((item, ex))
          End Try
        End If
      Next
    Next

    Return warnings
  End Function

  ' Modelo
  Public Shared Function ModelLoadOf(statement As IStatement) As IEtlStatement
    ' Procedures delegate to their model load. Other statements are returned only if they are
    ' loads themselves, otherwise Nothing.
    Dim etl As ICreateProcedure = TryCast(statement, ICreateProcedure)
    If etl IsNot Nothing Then Return etl.ModelLoad()
    Return TryCast(statement, IEtlStatement)
  End Function

  Public Shared Function LoadColumns(load As IEtlStatement, context As TranspileContext, Optional model As String = Nothing) As List(Of IColumn)
    Dim query As IQueryStatement = load.QueryStatement
    Dim description As String = query.Description
    ' The query description is shown as a progress message while the schema is read, and Finally
    ' restores it even when GetColumns throws.
    Try
      If model IsNot Nothing Then query.Description = String.Format(Language.Literals.ObtainingTheSchemaOfTheModelParameterElipsis, model)
      Dim columns As IEnumerable(Of IColumn) = query.GetColumns(context)
      ' Requires context.Connection to be set, which ResolveDataTypes ensures before calling.
      Return context.Connection.CreateColumns(load, context, columns).ToList()
    Finally
      query.Description = description
    End Try
  End Function

  ' Utils
  Public Shared Function ToTable(columns As IEnumerable(Of ModelColumn)) As DataTable
    Dim table As DataTable = (New ModelColumnsSydadexView()).EmptyTable
    For Each column In columns
      ' Nothing values become DBNull. Referenced columns are joined with ", " (["id", "code"]
      ' gives "id, code"), and an empty list becomes DBNull.
      table.Rows.Add(column.Model, column.Name, column.Position, If(CObj(column.DataType), DBNull.Value), column.IsPrimaryKey, column.IsKey, column.IsNotNull, If(CObj(column.IndexType), DBNull.Value), column.IsClustered, If(CObj(column.ReferencedModel), DBNull.Value), If(column.ReferencedColumns.Count <> 0, CObj(String.Join(", ", column.ReferencedColumns)), DBNull.Value), column.Path, If(column.Line.HasValue, CObj(column.Line.Value), DBNull.Value))
    Next
    Return table
  End Function

#Region "DBNames"

  ''' <summary>
  ''' Shadows hides the base ViewName; Identifier below is parsed from this value.
  ''' </summary>
  Public Shadows Const ViewName As String = "sydadex.model_columns"

  Public Const PrimaryKeyIndexType As String = "PRIMARY KEY"
  Public Const UniqueIndexType As String = "UNIQUE"
  Public Const NonUniqueIndexType As String = "NONUNIQUE"

  Public Const ModelColumnName As String = "model"
  Public Const ColumnNameColumnName As String = "column_name"
  Public Const PositionColumnName As String = "position"
  Public Const DataTypeColumnName As String = "data_type"
  Public Const IsPrimaryKeyColumnName As String = "is_primary_key"
  Public Const IsKeyColumnName As String = "is_key"
  Public Const IsNotNullColumnName As String = "is_not_null"
  Public Const IndexTypeColumnName As String = "index_type"
  Public Const IsClusteredColumnName As String = "is_clustered"
  Public Const ReferencedModelColumnName As String = "referenced_model"
  Public Const ReferencedColumnsColumnName As String = "referenced_columns"
  Public Const PathColumnName As String = "path"
  Public Const LineColumnName As String = "line"

  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()
#End Region

End Class 'ModelColumnsSydadexView

'ENTITY/////////////////////////////////////////////////////////////////////
Public NotInheritable Class ModelColumn

  ''' <summary>
  ''' Column is the only settable property so that ResolveDataTypes can replace it after
  ''' construction.
  ''' </summary>
  Public Sub New(model As String, position As Integer, column As IColumn, path As String, line As Integer?)
    _Model = model
    _Position = position
    Me.Column = column
    _Path = path
    _Line = line
  End Sub

  Public ReadOnly Property Model As String
  Public ReadOnly Property Position As Integer
  Public Property Column As IColumn
  Public ReadOnly Property Path As String
  Public ReadOnly Property Line As Integer?

  ''' <summary>
  ''' Name and the properties below read the current Column on every call, so they reflect any
  ''' replacement.
  ''' </summary>
  Public ReadOnly Property Name As String
    Get
      Return Column.Name()
    End Get
  End Property

  Public ReadOnly Property DataType As String
    Get
      Return DataTypeOf(Column)
    End Get
  End Property

  ' Dentro de una definición de columna de una instrucción create model el tipo de dato
  ' se lee de ColumnDefinition.Schema, que en tipo esquema es de tipo ColumnDataType.
  ' Si el modelo tiene columnas de sistema, se obtiene el tipo de dato de metadatos. En
  ' tipo metadatos el tipo de dato es un string obtenido directamente de la base de 
  ' datos que, en el caso de SqlServer, después del tipo puede incluir la nulabilidad, 
  ' que tiene el formato SizedIdentifier con size nulo. Para tratar los tipos de manera 
  ' homogénea, se extrae la nulabilidad si existe en DataType
  '
  ' Un problema de este enfoque es que haya dos maneras de obtener el tipo de dato; 
  ' como string en el tipo de la columna y como ColumnDataType en la definición de 
  ' la columna en el create model. También se podía haber obtenido todos de string 
  ' analizando ColumnDataType, que es el string de la definición, y simplificándolo
  ' quitar quoters. Opté, para evitar ese análisis, por obtener ese tipo con éste nombre
  ' de método
  Public Shared Function DataTypeOf(c As IColumn) As String
    ' Example: "varchar(10) NOT NULL" gives "varchar(10)". " NOT NULL" is tested before " NULL"
    ' because the latter is its suffix, and the reverse order would leave "varchar(10) NOT". An
    ' empty type returns Nothing and ends up as DBNull.
    Dim columnDataType As String = c.ColumnDataType()
    If String.IsNullOrEmpty(columnDataType) Then Return Nothing
    For Each nullability In {" NOT NULL", " NULL"}
      If columnDataType.EndsWith(nullability, StringComparison.OrdinalIgnoreCase) Then Return columnDataType.Substring(0, columnDataType.Length - nullability.Length)
    Next
    Return columnDataType
  End Function

  Public ReadOnly Property IsPrimaryKey As Boolean
    Get
      Return Column.IsPK()
    End Get
  End Property

  Public ReadOnly Property IsKey As Boolean
    Get
      Return Column.IsBk()
    End Get
  End Property

  Public ReadOnly Property IsNotNull As Boolean
    Get
      Return Column.IsNotNull()
    End Get
  End Property

  Public ReadOnly Property IndexType As String
    Get
      ' A primary key reports PRIMARY KEY even if the column is also marked unique.
      If Column.IsPK() Then
        Return ModelColumnsSydadexView.PrimaryKeyIndexType
      ElseIf Column.IsUnique() Then
        Return ModelColumnsSydadexView.UniqueIndexType
      ElseIf Column.IsNonUnique() Then
        Return ModelColumnsSydadexView.NonUniqueIndexType
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public ReadOnly Property IsClustered As Boolean
    Get
      Return Column.IsClustered()
    End Get
  End Property

  Public ReadOnly Property ReferencedModel As String
    Get
      Return Column.ForeignKey?.ReferencedTable?.FullName
    End Get
  End Property

  Public ReadOnly Property ReferencedColumns As List(Of String)
    Get
      ' With no referenced table name the list is empty, even if the foreign key lists columns.
      If ReferencedModel Is Nothing Then
        Return New List(Of String)()
      Else
        Return ModelKeysSydadexView.Unbracketed(Column.ForeignKey.ReferencedColumns.EmptyIfNull())
      End If
    End Get
  End Property

  ''' <summary>
  ''' A primary key is marked NONCLUSTERED only when it is not clustered, while other indexes are
  ''' marked CLUSTERED only when clustered. Example: a nonclustered, not-null primary key
  ''' referencing dbo.T (id) yields PK, NONCLUSTERED, NOT NULL, REFERENCES dbo.T (id).
  ''' </summary>
  Public Iterator Function Marks() As IEnumerable(Of String)
    If IsPrimaryKey Then
      Yield "PK"
      If Not IsClustered Then Yield "NONCLUSTERED"
    ElseIf IndexType IsNot Nothing Then
      Yield IndexType
      If IsClustered Then Yield "CLUSTERED"
    End If
    If IsNotNull Then Yield "NOT NULL"
    If ReferencedModel IsNot Nothing Then
      Dim columns As List(Of String) = ReferencedColumns
      Yield $"REFERENCES {ReferencedModel}{If(columns.Count = 0, "", $" ({String.Join(", ", columns)})")}".NoTranslate()
    End If
  End Function

End Class 'ModelColumn
