' Wraps an INDEX statement, keeps it as an IIndex, and finds its table by matching the index's
' table name against the project's tables.
Imports Sydadex.Sql

<TipoCreate(InstructionType.INDEX)>
Public Class IndexStatementInfo
    Inherits StatementInfo

    Public Property Index As IIndex

    Public Sub New(file As SydadexFile, i As IStatement)
        MyBase.New(file, i)
        Me.Index = i
    End Sub

    Public ReadOnly Property Tabla() As TableStatementInfo
        Get
            ' Returns Nothing when no project table's invariant name matches the index's full
            ' table name.
            Return Project.Tablas.Where(Function(t) t.NameInvariant.EsIgualA(Me.Index.TableName.FullName)).FirstOrDefault
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.Index
    End Function
End Class
