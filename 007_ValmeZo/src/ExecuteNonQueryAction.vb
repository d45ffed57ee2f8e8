' Runs one statement that returns no rows. Virtual statements are saved through the SQL library
' and reported to the engine instead of being sent to a database. All other statements run on the
' action's own Connection, or on the engine's connection when that is Nothing. ToString gives a
' short one-line label for display.
Imports Sydadex.Sql

Public Class ExecuteNonQueryAction
    Inherits EngineAction

    Private Sentence As IStatement
    Private ActionName As String

    Public Sub New(ByVal renreVo As String,
                   Optional name As String = Nothing)
        ' Parses the text into a statement. When name is given, it replaces the derived text in
        ' ToString.
        Me.New(renreVo.ToStatement)
        Me.ActionName = name
    End Sub
    Public Sub New(ByVal sentence As IStatement)
        Me.Sentence = sentence
    End Sub

    Public Property Connection As IDataSource

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        If TypeOf Me.Sentence Is IVirtualStatement Then
            Dim TranspileContext As New Sql.TranspileContext With {.EngineContext = engine}
            Global.Sydadex.Sql.ExtensionesDeVirtualStatement.SaveVirtualStatement(Me.Sentence, TranspileContext)
            engine.WriteText(String.Format(Language.Literals.SavedParameterBetweenParentheses, Me.Sentence.StatementType))

        Else
            Dim Connection As IDataSource = Me.Connection.IfIsNull(engine.Connection)
            ' A use-database statement runs on a clone of the connection that has no default
            ' database.
            If Me.Sentence.Type = InstructionType.Use_Database Then Connection = Connection.CloneWithoutDefaultDatabase
            Connection.ExecuteNonQuery(Me.Sentence, engine)

        End If
    End Sub

    Public Overrides Function ToString() As String
        If Not Me.ActionName Is Nothing Then Return Me.ActionName

        Try
            ' Single-line text is returned whole, whatever its length. Multi-line text under 40
            ' characters is joined with spaces. A two-line statement of 60 characters is joined
            ' and cut to its first 40 characters, followed by (...). Any failure falls back to the
            ' base ToString.
            Dim str As String = Me.Sentence.RenreVo.TrimEnd
            If str.Lines.Count = 1 Then Return str
            If str.Length < 40 Then Return str.Lines.JoinSpace
            Return str.Lines.JoinSpace.Left(40) + "(...)"
        Catch ex As Exception
            Return MyBase.ToString
        End Try
    End Function

    Public ReadOnly Property RenreVo As String
        Get
            Return Me.Sentence?.RenreVo
        End Get
    End Property

End Class
