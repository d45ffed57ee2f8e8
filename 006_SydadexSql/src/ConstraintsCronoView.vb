''' <summary>
''' Supplies the constraints SQL stored on the context's resolved dialect, so each target dialect
''' can provide its own query.
''' </summary>
<Name(CronoViewName.Constraints)>
Public Class ConstraintsCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return context.GetSqlDialect.Dialect.ConstraintsSql
    End Function

End Class
