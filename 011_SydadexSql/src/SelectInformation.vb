' Answers an information query over script files. By default it echoes its own query text; in SQL
' mode it emits one SELECT per found node, chained with UNION ALL. Information joins the files'
' text, parses it as one script and picks nodes of the requested kind. SelectsIndividuales turns
' each node's named items into a SELECT, and Columns reads its names from the first node. Each
' call to Information parses the files again.
Imports System.IO

Friend Class SelectInformation
    Inherits ScriptNode
    Implements CustomSelect
    Private ReadOnly Tipo As InformationType
    Private ReadOnly Files As FilesId
    Friend Sub New(tipo As InformationType, id As FilesId)
        Me.Tipo = tipo
        Files = id
    End Sub
    ''' <summary>
    ''' Column names come from the first node's items, and with no nodes the clause is empty.
    ''' Setting this property throws.
    ''' </summary>
    Public Property Columns As ColumnsClause Implements CustomSelect.Columns
        Get
            Dim infos = Information.FirstOrDefault
            If infos IsNot Nothing Then Return New ColumnsClause(infos.Information.Select(Function(s) New Column(s.Name)))
            Return New ColumnsClause(New Column() {})
        End Get
        Set(value As ColumnsClause)
            Throw New NotImplementedException
        End Set
    End Property

    ''' <summary>
    ''' Describes one parsed statement as five items: type, subtype, main identifier schema, main
    ''' identifier name and line number.
    ''' </summary>
    Public Class StatmentInformation
        Implements InformationNode
        Private ReadOnly SqlStm As IInstruccion

        Public Sub New(sn As IInstruccion)
            SqlStm = sn
        End Sub

        Private Function FileName() As String
            If SqlStm.Location IsNot Nothing AndAlso SqlStm.Location.File IsNot Nothing Then Return SqlStm.Location.File.FullName
            Return Nothing
        End Function

        Public Iterator Function Information() As IEnumerable(Of InformationItem) Implements InformationNode.Information
            Yield New InformationItem("STATEMENT_TYPE", SqlStm.StatementType)
            Yield New InformationItem("STATEMENT_SUBTYPE", SqlStm.StatementSubtype)

            ' Schema and name are null when the statement has no main identifier.
            Yield New InformationItem("MAIN_IDENTIFIER_SCHEMA", SqlStm.MainIdentifier?.Schema)
            Yield New InformationItem("MAIN_IDENTIFIER_NAME", SqlStm.MainIdentifier?.Name)

            Yield New InformationItem("LINE_NUMBER", If(SqlStm.Location?.LineNumber, 0))
        End Function

    End Class

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            ' Two nodes give "SELECT ..." followed by a line break and "UNION ALL SELECT ...",
            ' which together form one query.
            Return String.Join(vbCrLf & "UNION ALL ", SelectsIndividuales)
        End If
        Return $"{Tipo.ToString.ToUpper} INFORMATION IN {Files.Code(config)}"
    End Function

    Private Function Information() As IEnumerable(Of InformationNode)
        ' The YAML header is removed from each file before the texts are joined, so that only
        ' script text is parsed.
        Dim filestext = Files.FilesInfo.Select(Function(fi) fi.RemoveYamlHeader(Nothing)).ToList
        Dim script = String.Join(vbCrLf, filestext)
        Dim parsed = Context.ParseScript(script)
        Select Case Tipo
            Case InformationType.Tables
                ' Views are counted as tables here.
                Return parsed.Items.Where(Function(i) i.Type = InstructionType.CreateTable Or i.Type = InstructionType.CreateView).Select(Function(i) CType(i, InformationNode)).ToList
            Case InformationType.Columns
                ' Columns come only from CREATE TABLE statements and are flattened across all
                ' tables, so views add none.
                Return parsed.Items.Where(Function(i) i.Type = InstructionType.CreateTable).Select(Function(i) CType(i, CreateTable)).SelectMany(Function(t) t.Columns).ToList
            Case InformationType.Routines
                Return parsed.Items.Where(Function(i) i.Type = InstructionType.CreateProcedure Or i.Type = InstructionType.CreateFunction).Select(Function(i) CType(i, InformationNode)).ToList
            Case InformationType.Statements
                ' Unlike the other cases this result is not materialized, so each enumeration
                ' wraps the statements anew.
                Return parsed.Items.Select(Function(sn) New StatmentInformation(sn))
        End Select
        Throw New NotImplementedException
    End Function


    Public Iterator Function SelectsIndividuales() As IEnumerable(Of String)
        Dim first As Boolean = True
        For Each t In Information()
            ' Only the first SELECT is built with first set to True, because the flag is cleared
            ' after its yield.
            Dim columns = String.Join(",", t.Information.Select(Function(i) i.ToSql(first)))
            Yield $"SELECT {columns}"
            first = False
        Next
    End Function

End Class
