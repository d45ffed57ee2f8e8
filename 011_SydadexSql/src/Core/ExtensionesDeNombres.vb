Imports System.Runtime.CompilerServices

''' <summary>
''' Names that callers derive from an identifier or a dialect (Workflow; ValmeZo's LastLogsSql).
''' </summary>
Public Module ExtensionesDeNombres

    ''' <summary>
    ''' The identifier of the procedure that loads a table by default; a table workflow step is logged under it.
    ''' ASSUMPTION: the original naming rule was not recovered (no generated load procedure is named anywhere in
    ''' the sources), so the procedure is taken to carry the table's own name.
    ''' </summary>
    <Extension> Public Function DefaultLoadProcedureNameIdentifier(table As IIdentifier) As IIdentifier
        Return table
    End Function

    ' UniqueBkKeywordInName(SqlDialect): ExtensionesDeDialect.vb.

End Module
