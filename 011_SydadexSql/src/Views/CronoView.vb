Imports System.Runtime.CompilerServices

''' <summary>
''' A crono$ view: a named table whose rows come from the RenreVo script it returns. The view's name
''' is its NameAttribute.
''' </summary>
Public Interface ICronoView
    ''' <summary>The names of the columns the view returns; Nothing when the view keeps no list.</summary>
    ReadOnly Property ColumnNames As IEnumerable(Of String)
    Function RenreVo(request As TranspileContext) As String
End Interface

' Kinds a view is grouped by (see Language.GetCronoViewCategory); StableCronoView is no kind, it
' marks a view whose rows do not depend on the connection.

''' <summary>A view over the metadata of the connected database (schemas, tables, columns...).</summary>
Public Interface MetadataDatabaseCronoView
End Interface

''' <summary>A view over the state of the connected database server (transactions, waits...).</summary>
Public Interface DatabaseCronoView
End Interface

''' <summary>A view over the program's own metadata (views, functions...).</summary>
Public Interface MetadataCronoView
End Interface

''' <summary>A calendar view (dates, weeks, months, time zones).</summary>
Public Interface CalendarCronoView
End Interface

''' <summary>A view of reference data (countries, regions, characters, directory entries).</summary>
Public Interface MiscCronoView
End Interface

''' <summary>A view whose rows do not depend on the connection.</summary>
Public Interface StableCronoView
End Interface

''' <summary>A feature (function, action) left out of the lists the user sees.</summary>
Public Interface HiddenFeature
End Interface

''' <summary>
''' A view whose rows are computed in .NET as a DataTable. Its RenreVo reads the table under a
''' temporary name, and the table is left in the context's PendingBulks for the engine to load
''' under that name before the SQL runs.
''' </summary>
Public MustInherit Class DataTableCronoView
    Implements ICronoView

    ''' <summary>The columns of the view, with no rows.</summary>
    Public Overridable ReadOnly Property EmptyTable As DataTable
        Get
            Return Table(New TranspileContext).Clone
        End Get
    End Property

    Public Overridable Function Table() As DataTable
        Return EmptyTable
    End Function

    Public Overridable Function Table(context As TranspileContext) As DataTable
        Return Table()
    End Function

    ''' <summary>
    ''' The rows for an engine's shared context (the engine loads its PendingBulks with it).
    ''' </summary>
    Public Overridable Function Table(context As ISharedContext) As DataTable
        Return Table(If(TryCast(context, TranspileContext), New TranspileContext With {.EngineContext = context}))
    End Function

    ''' <summary>
    ''' The temporary name the table is loaded under, e.g. #crono_views for crono$crono_views.
    ''' </summary>
    Public Overridable ReadOnly Property MaterializedName As String
        Get
            Return "#" & Me.GetType.GetName.Split("$"c).Last.ToLower
        End Get
    End Property

    Public Overridable ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return EmptyTable.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList
        End Get
    End Property

    Public Overridable Function RenreVo(request As TranspileContext) As String Implements ICronoView.RenreVo
        Dim context As ISharedContext = If(request?.EngineContext, request)
        If context.PendingBulks Is Nothing Then context.PendingBulks = New List(Of PendingBulk)
        context.PendingBulks.Add(New PendingBulk(Me, MaterializedName))
        Return $"SELECT * FROM {MaterializedName}"
    End Function

End Class

''' <summary>
''' The catalogue scripts of one dialect.
''' </summary>
Public Class DialectScripts

    Public ReadOnly Property SqlDialect As SqlDialect

    Public Sub New(dialect As SqlDialect)
        SqlDialect = dialect
    End Sub

    Public ReadOnly Property DatabaseSql As String
        Get
            Return If(SqlDialect = SqlDialect.Postgres, EmbeddedResources.PostgresDatabases, EmbeddedResources.Databases)
        End Get
    End Property

    Public ReadOnly Property AnsiColumnsSql As String
        Get
            Return EmbeddedResources.AnsiColumns
        End Get
    End Property

    Public ReadOnly Property AnsiForeignKeysSql As String
        Get
            Return EmbeddedResources.AnsiForeignKeys
        End Get
    End Property

    Public ReadOnly Property ConstraintsSql As String
        Get
            Return EmbeddedResources.Constraints
        End Get
    End Property

    Public ReadOnly Property ConstraintsColumnsSql As String
        Get
            Return EmbeddedResources.ConstraintsColumns
        End Get
    End Property

End Class

Public Module ExtensionesDeCronoView

    <Extension>
    Public Function Dialect(sqlDialect As SqlDialect) As DialectScripts
        Return New DialectScripts(sqlDialect)
    End Function

    ''' <summary>
    ''' The dialect the context transpiles to: the TranspileContext's, else the connection's, else
    ''' the parse options' (SQL Server when there is none).
    ''' </summary>
    <Extension>
    Public Function GetSqlDialect(context As ISharedContext) As SqlDialect
        If TypeOf context Is TranspileContext Then Return CType(context, TranspileContext).SqlDialect
        Return If(context?.Connection?.Dialect, If(context?.ParseOptions?.SqlDialect, SqlDialect.SQLServer))
    End Function

    <Extension>
    Public Function IsSnowflake(context As ISharedContext) As Boolean
        Return context.GetSqlDialect = SqlDialect.Snowflake
    End Function

    ''' <summary>
    ''' The items as ";"-separated CSV text: a header with the names of T's properties, then one line
    ''' per item; a value holding ";", a quote or a line break is quoted.
    ''' </summary>
    <Extension>
    Public Function ToCsv(Of T)(items As IEnumerable(Of T)) As String
        Dim properties = GetType(T).GetProperties.Concat(GetType(T).GetInterfaces.SelectMany(Function(i) i.GetProperties)).
            Where(Function(p) p.CanRead AndAlso p.GetIndexParameters.Length = 0).ToList
        Dim quote = Function(value As Object) As String
                        Dim text = If(value?.ToString, "")
                        If text.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return text
                        Return """" & text.Replace("""", """""") & """"
                    End Function
        Dim lines As New List(Of String) From {String.Join(";", properties.Select(Function(p) p.Name))}
        For Each item In items
            lines.Add(String.Join(";", properties.Select(Function(p) quote(p.GetValue(item)))))
        Next
        Return String.Join(vbCrLf, lines)
    End Function

End Module

Partial Class Language

    ''' <summary>
    ''' The kind of a view, from the kind interface it implements: "MetadataDatabase" for a
    ''' MetadataDatabaseCronoView, "Calendar" for a CalendarCronoView... ("Other" with none).
    ''' </summary>
    Public Shared Function GetCronoViewCategory(viewType As Type) As String
        Dim kind = viewType.GetInterfaces.
            Select(Function(i) i.Name).
            Where(Function(n) n.EndsWith("CronoView") AndAlso n <> NameOf(ICronoView) AndAlso n <> NameOf(StableCronoView)).
            OrderBy(Function(n) n).
            FirstOrDefault
        Return If(kind Is Nothing, "Other", kind.Substring(0, kind.Length - "CronoView".Length))
    End Function

End Class
