' Emits the statements that drop a stored procedure, and provides a shared builder for guarded
' routine drops. In SQL mode Codes yields an optional USE, then either the guarded drop from
' CodeDropRoutineIfExists or a bare schema-qualified DROP PROCEDURE. Other modes jump to SKIP for
' the inline IF EXISTS form, built on the name's own Code.
Imports System.Text

Class DropProcedureStm
    Inherits SqlStm
    Private ReadOnly ProcName As ProcedureName
    Private ReadOnly IfExists As Boolean

    Sub New(name As ProcedureName, modifier As CreateModifiers)
        MyBase.New(InstructionType.DropProcedure, name)
        Me.ProcName = name
        Me.IfExists = (modifier = CreateModifiers.IfExists)
    End Sub

    Friend Shared Function CodeDropRoutineIfExists(name As Identifier, config As Config) As String
        Dim sql As New StringBuilder
        Dim tipo$
        ' The routine kind follows the identifier's type. A FunctionName gives FUNCTION in both
        ' the ROUTINE_TYPE filter and the DROP, and any other identifier gives PROCEDURE.
        tipo = If(TypeOf name Is FunctionName, "FUNCTION", "PROCEDURE")
        sql.Append(String.Format("IF EXISTS (SELECT 1 FROM {0}INFORMATION_SCHEMA.ROUTINES WHERE ", name.DbPrefix()))
        If name.HasSchema Then
            sql.Append(String.Format("ROUTINE_SCHEMA='{0}' AND ", name.Schema))
        End If
        sql.AppendLine(String.Format("ROUTINE_NAME='{0}' AND ROUTINE_TYPE='{1}')", name.Name, tipo))
        sql.Append(String.Format("DROP {0} {1};", tipo, name.NombreConEsquema))
        Return sql.ToString()
    End Function

    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
        Dim sqlStm As String
        sqlStm = "DROP PROCEDURE {0};"
        If config.IsSql Then
            If Me.ProcName.TieneDatabase Then
                Yield "USE " & Me.ProcName.DatabaseName()
            End If
        Else
            GoTo SKIP
        End If

        If Me.IfExists Then
            Yield DropProcedureStm.CodeDropRoutineIfExists(Me.ProcName, config)
            ' Exit here so the unguarded DROP below is not yielded as a second statement.
            Exit Function
        End If
        Yield String.Format(sqlStm, Me.ProcName.NombreConEsquema)
        Exit Function
SKIP:
        If Me.IfExists Then
            sqlStm = "DROP PROCEDURE IF EXISTS {0}"
        End If
        Yield String.Format(sqlStm, Me.ProcName.Code(config))
    End Function
End Class
