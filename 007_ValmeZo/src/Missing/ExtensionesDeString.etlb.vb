Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Partial Public Module ExtensionesDeString

    ''' <summary>
    ''' Parses the RenreVo as the options' sentence type asks (a query, an expression, else one statement) and, with
    ''' an engine context, transpiles it to the SQL of its connection; the result holds the exception when either fails.
    ''' </summary>
    <Extension()>
    Public Function CheckIsValidRenreVo(renreVo As String, options As RenreVoValidationOptions) As RenreVoValidationResult
        Dim result As New RenreVoValidationResult
        Try
            Select Case options?.SentenceType
                Case RenreVoValidationType.Query
                    Dim query = renreVo.ToQueryStatement
                    If options.EngineContext IsNot Nothing Then result.Sql = String.Join(Environment.NewLine, query.Transpile(options.EngineContext))
                Case RenreVoValidationType.Expression, RenreVoValidationType.SqlExpression
                    result.Sql = renreVo.ToExpression(Nothing).RenreVo
                Case Else
                    Dim statement = renreVo.ToStatement
                    If options?.EngineContext IsNot Nothing Then result.Sql = String.Join(Environment.NewLine, statement.Transpile(options.EngineContext))
            End Select
        Catch ex As Exception
            result.Exception = ex
            result.Message = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The file at the path: an absolute path or address as it stands, a relative one in the folder of the base location
    ''' (the project file, for a path kept in its settings).
    ''' </summary>
    <Extension()>
    Public Function PathToFileLocation(path As String, baseLocation As FileLocation) As FileLocation
        If String.IsNullOrEmpty(path) Then Return Nothing
        If path.IsAbsolutePath OrElse baseLocation Is Nothing Then Return path.ToFileLocation
        Return baseLocation.ParentDirectory.Combine(path)
    End Function

End Module
