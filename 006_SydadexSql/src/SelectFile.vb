''' <summary>
''' Reads rows from a delimited text file. For SQL targets the file is loaded into a DataTable,
''' converted to RenreVo and transpiled into the current dialect, so the data is inlined. For other
''' targets the FILE clause is rebuilt from the stored filename, header flag and separator.
''' </summary>
Friend Class SelectFile
    Inherits ScriptNode
    Implements CustomSelect

    Sub New(filename As StringValue, withColumnsNames As Boolean, separador As StringValue)
        Me.Filename = filename.Text
        If separador IsNot Nothing Then Me.Separador = separador.Text
        Me.WithColumnNames = withColumnsNames
    End Sub

    Private _Filename As String
    Private Property Filename As String
        Get
            Return _Filename
        End Get
        Set(value As String)
            _Filename = value
        End Set
    End Property

    ReadOnly Separador As String
    ReadOnly WithColumnNames As Boolean


    Dim _Columns As ColumnsClause
    Public Property Columns As ColumnsClause Implements CustomSelect.Columns
        Get
            ' Columns come from the parsed table's column names, so reading them loads the file.
            Return IfIsNull(_Columns, Function() New ColumnsClause(Me.Table.DataColumns.Select(Function(c) c.ColumnName).ToList.Select(Function(s) New Column(s))))
        End Get
        Set(value As ColumnsClause)
            Throw New NotImplementedException
        End Set
    End Property


    Friend Overrides Function Code(config As Config) As SqlString

        If config.IsSql Then
            ' The filename is rewritten with the engine context before reading, and the rewritten
            ' value stays on the instance.
            Filename = Filename?.Replace(config.EngineContext)
            Return Me.Table.TableToRenreVo.Transpile(config.ActualDialect)
        Else
            Dim parameters As New List(Of String) From {"FILE"}
            If WithColumnNames Then parameters.Add("WITH COLUMN NAMES")
            parameters.Add(Filename.EntrecomillaSimple)
            If Separador IsNot Nothing Then
                ' The separator is written between single quotes exactly as given.
                parameters.Add($"SEPARATOR '{Separador}'")
            End If
            Return parameters.JoinSpace()
        End If
    End Function

    Private _Table As DataTable
    Private ReadOnly Property Table As DataTable
        Get
            ' The header flag and the separator are passed to the CSV parser.
            Return IfIsNull(_Table, Function() Filename.ReadString.CsvToDataTable(WithColumnNames, Separador))
        End Get
    End Property

End Class
