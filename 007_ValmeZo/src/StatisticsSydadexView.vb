Imports Sydadex.Sql

''' <summary>
''' <see cref="ISydadexView"/> que ejecuta la query
''' indicada en <see cref="Query"/> y calcula para 
''' cada columna del resultado de la query el 
''' número de valores nulos, diferentes, etc.
''' </summary>
<Sydadex.Sql.Name("Sydadex$Statistics")>
Partial Public Class StatisticsSydadexView
    Implements ISydadexView, DatabaseSydadexView

#Region "Sydadex$ sql"
    ''' <summary>
    ''' Texts written into the Nullable and IsUnique result columns.
    ''' </summary>
    Public Const NullValue As String = "NULL"
    Public Const NotNullValue As String = "NOT NULL"
    Public Const UniqueValue As String = "UNIQUE"

    Public Const ViewName As String = "sydadex.statistics"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()


    ''' <summary>
    ''' Query whose result columns are profiled; its ORDER BY is removed before use.
    ''' </summary>
    Public Property Query As IQueryStatement

#End Region

End Class
