' Lists a file's CREATE VIEW statements as views, shown with the database-view icon and typed with
' ValmeZo's View literal.
Imports ValmeZo
Imports Sydadex.Sql

<TipoCreate(InstructionType.CreateView)>
Public Class ViewStatementInfo
    Inherits TableOrViewStatementInfo

    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)
    End Sub

    Public Overrides ReadOnly Property Icon As Images16
        Get
            Return Images16.DatabaseView
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.View
    End Function
End Class
