''' <summary>
''' Returns the foreign-key SQL text held by the dialect that the transpile context resolves through
''' GetSqlDialect.
''' </summary>
<Name(CronoViewName.AnsiForeignKeys)>
Public Class AnsiForeignKeysCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return context.GetSqlDialect.Dialect.AnsiForeignKeysSql
    End Function

End Class
