''' <summary>
''' Renders a call to a procedure as statement text: the SQL dialect names the procedure and passes
''' each parameter's default value, or NULL when it has none, while the other dialect defers to the
''' procedure's own rendering.
''' </summary>
Friend Class ExecuteProcedureStm
    Inherits DMLStm
    Friend ReadOnly Procedure As Procedure
    Public Sub New(proc As Procedure)
        MyBase.New(InstructionType.Execute, CType(proc.ProcedureName, Identifier))
        Me.Procedure = proc
    End Sub
    Friend Overrides Function Code(config As Config) As SqlString
        Dim result As SqlString
        If config.IsSql Then
            ' Trim drops the trailing space when there are no parameters, giving "EXECUTE p;".
            result = CType($"EXECUTE {CType(Me.Procedure.ProcedureName, Identifier).Code(config)} {String.Join(",", Parameters())}".Trim() & ";", SqlString)
        Else
            ' No semicolon is appended here.
            result = "EXECUTE PROCEDURE " & Me.Procedure.Code(config)
        End If
        Return result
    End Function
    Private Iterator Function Parameters() As IEnumerable(Of String)

        ' Yields nothing when the procedure has no parameter list.
        If Procedure.Parameters IsNot Nothing Then
            For Each param In Procedure.Parameters.Items
                If param.DefaultValue Is Nothing Then
                    Yield "NULL"
                Else
                    Yield param.DefaultValue.SQL()
                End If
            Next
        End If

    End Function
End Class
