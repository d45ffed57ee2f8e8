''' <summary>
''' Builds the statements that drop a function, with an optional existence guard set by the IfExists
''' modifier. SQL mode yields an optional USE, then one text that holds the ROUTINES guard and the
''' schema-qualified DROP. Other modes jump to SKIP and use the inline IF EXISTS form.
''' </summary>
Class DropFunctionStm
    Inherits SqlStm
    Private ReadOnly IfExists As Boolean
    Private ReadOnly FunctionName As FunctionName

    Sub New(name As FunctionName, modifier As CreateModifiers)
        MyBase.New(InstructionType.DropFunction, name)
        Me.FunctionName = name
        Me.IfExists = (modifier = CreateModifiers.IfExists)
    End Sub

    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
        Dim sqlStm As String
        sqlStm = "DROP FUNCTION {0};"
        If config.IsSql Then
            If Me.FunctionName.TieneDatabase Then
                Yield "USE " & Me.FunctionName.DatabaseName()
            End If
        Else
            ' Jumping past the SQL branch keeps the USE and the catalog guard out of non-SQL
            ' output. In the SKIP form the trailing semicolon stays only when IfExists is off.
            GoTo SKIP
        End If

        Dim sql As New Text.StringBuilder
        If Me.IfExists Then
            sql.Append("IF EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.ROUTINES WHERE ")
            If Me.FunctionName.HasSchema Then
                sql.Append(String.Format("ROUTINE_SCHEMA='{0}' AND ", Me.FunctionName.Schema))
            End If
            sql.AppendLine(String.Format("ROUTINE_NAME='{0}' AND ROUTINE_TYPE='FUNCTION')", Me.FunctionName.Name))
        End If
        sql.AppendLine(String.Format(sqlStm, Me.FunctionName.NombreConEsquema))
        Yield sql.ToString()
        Exit Function
SKIP:
        If Me.IfExists Then
            sqlStm = "DROP FUNCTION IF EXISTS {0}"
        End If
        Yield String.Format(sqlStm, Me.FunctionName.Code(config))
    End Function

End Class
