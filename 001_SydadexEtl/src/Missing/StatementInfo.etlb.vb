Imports Sydadex.Sql

Partial Public Class StatementInfo

    ''' <summary>
    ''' Whether the statement stands inside another one (a statement of a DATABASE or procedure body): the ETL editor
    ''' lists only the top-level ones. The script root is no statement, so a top-level statement has no parent.
    ''' </summary>
    Public ReadOnly Property HasParent As Boolean
        Get
            Return Instruccion?.Parent IsNot Nothing
        End Get
    End Property

End Class
