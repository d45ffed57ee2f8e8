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

''' <summary>
''' Queries over a catalog, as the callers outside the assembly ask for them (ValmeZo cubes and queries).
''' </summary>
Public Module ExtensionesDeCatalogoPublicas

    ''' <summary>
    ''' The single SELECT of a RenreVo text, read against the catalog (its context knows the catalog, so
    ''' FROM DATABASE and the atomic queries resolve against it).
    ''' </summary>
    <Extension> Public Function ParseSingleSelect(cat As ICatalog, renreVo As String) As ISydadexConsulta
        Return renreVo.ParseSingleSelect(cat)
    End Function

End Module
