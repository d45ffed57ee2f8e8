''' <summary>
'''     Ejecutar codigo sql crudo
''' </summary>
Public Class ExecuteSqlAction
    Inherits EngineAction

    ''' <summary>
    ''' Copied into SQL when the action runs; SQL shadows any base member of that name.
    ''' </summary>
    Private SqlToExecute As String
    Private ReadOnly Conexion As Conexion
    Private ReadOnly SqlType As SqlTypes
    ''' <summary>
    ''' Holds a query result only until the shared ExecuteQuery takes it and clears it.
    ''' </summary>
    Private DataTable As DataTable

    Public Property RecordsAffected As Integer
    Public Shadows Property SQL As String

    ''' <summary>
    ''' Private, so instances come only from the shared members below.
    ''' </summary>
    Private Sub New(conn As Conexion, sqlText As String, kind As SqlTypes)

        Me.Conexion = conn
        Me.SqlToExecute = sqlText
        Me.SqlType = kind
    End Sub

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        Me.SQL = Me.SqlToExecute

        If Me.SqlType = SqlTypes.Query Then

            ' RecordsAffected holds rows read. A count reaching engine.MaxRows triggers the
            ' partial-results message, e.g. exactly 1000 rows with MaxRows 1000 still reports
            ' partial.
            Me.DataTable = engine.StartQuery(Me.SQL, Conexion)
            Me.RecordsAffected = Me.DataTable.Rows.Count
            logger.WriteLine(String.Format(Language.Literals.ParameterRowsRead, Me.RecordsAffected))

            If Me.RecordsAffected >= engine.MaxRows Then
                logger.WriteLine(Language.Literals.ShowingPartialResults, MessageStyle.Important)
            End If

        Else

            Try
                Me.RecordsAffected = Me.Conexion.ExecuteNonQuery(Me.SQL)
            Catch ex As Exception
                ' The failing text is logged as an error and the exception is rethrown unchanged.
                logger.WriteLine(Me.SQL, MessageStyle.Error)
                Throw
            End Try

            ' A provider count of -1 is reported with the generic executed message instead of a
            ' number.
            If Me.RecordsAffected <> -1 Then
                logger.WriteLine(String.Format(Language.Literals.ParameterRecordsAffected, Me.RecordsAffected))
            Else
                logger.WriteLine(Language.Literals.Executed)
            End If

        End If

    End Sub

    Public Overloads Shared Function ExecuteQuery(conn As Conexion, sqlText As String, engine As EngineContext) As DataTable

        Dim action As New ExecuteSqlAction(conn, sqlText, SqlTypes.Query)

        engine.Execute(action)
        ' The field is cleared after reading, so the action stops referencing the table.
        Dim result As DataTable = action.DataTable
        action.DataTable = Nothing
        Return result
    End Function

    Public Overloads Shared Sub ExecuteNonQuery(conn As Conexion, sqlText As String, engine As EngineContext)

        Dim stm As ExecuteSqlAction = GetNonQueryAction(sqlText, conn)
        engine.Execute(stm)
    End Sub

    Public Shared Function GetNonQueryAction(sqlText As String, Optional conn As Conexion = Nothing) As ExecuteSqlAction
        ' The connection is optional and defaults to Nothing.
        Return New ExecuteSqlAction(conn, sqlText, SqlTypes.Nonquery)
    End Function

End Class

Public Enum SqlTypes : Query : Nonquery : End Enum
