''' <summary>
''' Renders a column clause. In SQL mode it emits the bare column text; otherwise it emits COLUMNS
''' (...) or, with the optional-add flag, ADD COLUMNS (...), with a leading space for appending
''' after a table name.
''' </summary>
Friend Class TableColumns
    Inherits ScriptNode
    Friend ReadOnly OptionalAdd As Boolean
    Friend ReadOnly Columns As ColumnsClause

    Sub New(addcolumns As Boolean, columns As ColumnsClause)
        Me.OptionalAdd = addcolumns
        Me.Columns = columns
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim cadena = Me.Columns.Code(config)

        If config.IsSql Then
            Return cadena
        Else
            If Me.OptionalAdd Then
                Return $" ADD COLUMNS ({cadena})"
            Else
                Return $" COLUMNS ({cadena})"
            End If
        End If
    End Function


End Class
