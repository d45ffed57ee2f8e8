''' <summary>
''' Procedure identifier built from a full name or from a table, and able to find its CREATE
''' PROCEDURE in the enclosing Programa.
''' </summary>
Class ProcedureName
    Inherits Identifier

    Public Property IsFromTable As Boolean = False
    Public Sub New(ByVal nombreCompleto As String)
        MyBase.New(IdentifierType.Procedure, nombreCompleto)
    End Sub

    Public Sub New(ByVal tableName As TableName)
        ' For table [dbo].[t] the name is [LOAD dbo.t], and IsFromTable marks it as derived.
        MyBase.New(IdentifierType.Procedure, $"[LOAD {tableName.FullNameWithoutBrackets}]")
        Me.IsFromTable = True
    End Sub

    Private Function CreateProcedure() As CreateProcedureStm
        Return Me.AscendienteTipo(Of Programa).CreateProcedures _
            .Where(
                Function(i As CreateProcedureStm) i.ProcedureName.EsIdenticoA(Me)) _
                .SingleOrDefault()
    End Function

End Class
