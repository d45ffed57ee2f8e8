Imports Sydadex.Sql

''' <summary>
''' RenreVo se usa en otras librerias aparte de la de Finanzas,
''' no puede saber en cuales. A si que se utilizo la inversión de control,
''' Se transfiere el conocimiento a este dll donde se usa RenreVo.
''' Debes modificar tambien Crono.RenreVo.RenreVoDynamic
''' </summary>
Public Class RenreVoDynamic
    Implements IRenreVoDynamic

    ''' <summary>
    ''' context.EngineContext must hold an EngineContext, otherwise CType throws
    ''' InvalidCastException before the query runs.
    ''' </summary>
    Public Function ExecuteQuery(query As IStatement, context As TranspileContext) As DataTable Implements IRenreVoDynamic.ExecuteQuery
        Dim ec = CType(context.EngineContext, EngineContext)
        Return context.Connection.ExecuteQuery(query.Cast(Of IQueryStatement), ec)
    End Function

    Public Function CreateOrAlterTableAsQuery(etl As IEtlStatement, context As TranspileContext) As IEnumerable(Of String) Implements IRenreVoDynamic.CreateOrAlterTableAsQuery
        Dim result = etl.TargetTable.CreateOrAlterTableAsQuery(etl, context)
        ' ToList runs the sequence once, here, so callers get a fixed list of statements and
        ' do not rebuild them on every enumeration.
        Return result.ToList
    End Function

    Public Function GetColumns(query As IStatement, context As TranspileContext) As IEnumerable(Of IColumn) Implements IRenreVoDynamic.GetColumns
        Return query.Cast(Of IQueryStatement).GetColumns(context)
    End Function

    Public Function GetIdsByName(bi As IBusinessItem, memberName As String, context As TranspileContext) As IEnumerable(Of Object) Implements IRenreVoDynamic.GetIdsByName
        Dim result = bi.GetIdsByName(memberName)
        Return result
    End Function


End Class
