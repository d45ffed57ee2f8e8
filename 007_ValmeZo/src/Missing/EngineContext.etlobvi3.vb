Imports Sydadex.Sql

' Member of EngineContext the ETL project asks (Proyecto.HasDbLoggerDeclared) that its file does not hold.
Partial Public Class EngineContext

    ''' <summary>
    ''' True when the declarations read into this engine (saved as virtual statements) hold a DECLARE LOGGER.
    ''' </summary>
    Public ReadOnly Property HasDbLoggerDeclared As Boolean
        Get
            Return VirtualStatements.EmptyIfNull.Any(Function(v) v.VirtualStatementType = InstructionType.DeclareLogger)
        End Get
    End Property

End Class
