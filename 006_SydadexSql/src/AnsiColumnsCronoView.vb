''' <summary>
''' Returns the dialect's ANSI column-listing SQL, falling back to SQL Server when the context, its
''' parse options or its dialect is null.
''' </summary>
<Name(CronoViewName.AnsiColumns)>
Public Class AnsiColumnsCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return (context?.ParseOptions?.SqlDialect).IfIsNull(SqlDialect.SQLServer).Value.Dialect.AnsiColumnsSql
    End Function

End Class
