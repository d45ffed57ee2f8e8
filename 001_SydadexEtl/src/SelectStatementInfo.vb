' Lists a file's SELECT statements as queries, exposing the tables and views each query reads and
' whether any of them matches a given name.
Imports ValmeZo
Imports Sydadex.Sql

<TipoCreate(InstructionType.SelectStatement)>
Public Class SelectStatementInfo
    Inherits StatementInfo

    Public Sub New(file As SydadexFile, query As IStatement)
        MyBase.New(file, query)
    End Sub

    ''' <summary>
    ''' The tables and views the query reads.
    ''' </summary>
    Public ReadOnly Property Origenes As IEnumerable(Of String)
        Get
            Return Instruccion.SourceTables
        End Get
    End Property

    Public Function ContieneReferenciaA(name As String) As Boolean
        ' Each source is compared with EsIgualA, and the first match ends the search; a query with
        ' no sources gives False.
        Return Origenes.Any(Function(o) o.EsIgualA(name))
    End Function

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.Query
    End Function
End Class
