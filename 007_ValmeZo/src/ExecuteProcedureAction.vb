' Executes a stored procedure by building EXECUTE command text from Name and up to two optional
' parameter expressions. That text then runs as a non-query on the engine.
Imports Sydadex.Sql

<Sql.SDL("EXECUTE PROCEDURE")>
<Category("Ejecución")>
<Obsolete("No se me ocurre caso de uso real")>
Public Class ExecuteProcedureAction
    Inherits EngineAction
    Implements Sql.HiddenFeature

    Public Property Name() As String

    Public Property Parameter1 As Sql.IExpression

    Public Property Parameter2 As Sql.IExpression

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        ExecuteNonQuery(Me.Code, engine)
    End Sub

    Public ReadOnly Property Code As String
        Get
            Dim Result As String = "EXECUTE " & Me.Name
            ' Unset parameters are dropped. With Name P and only Parameter2 rendering as 5, the
            ' code is EXECUTE P 5. With no parameters, it is just EXECUTE P.
            Dim Parameters As IEnumerable(Of String) = {Me.Parameter1?.RenreVo, Me.Parameter2?.RenreVo}.SkipNulls
            If Not Parameters.IsEmpty Then
                Result += " " + Parameters.JoinComma
            End If
            Return Result
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format(Language.Literals.ExecuteProcedureParameterBetweenQuotes, Me.Name)
    End Function
End Class
