Imports Sydadex.Sql
''' <summary>
''' Conversión adecuada de valor a código sql.
''' (además en las fechas usa formato String ANSI)
''' </summary>
''' <returns>Cadena con la instrucción sql</returns>
Public Module ExtensionesGenerales

    ''' <summary>
    ''' Business items and expressions are tested before generic serialization, so they become
    ''' GUID-qualified names instead of serialized objects.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ObjectToSqlFormat(ByVal value As Object) As String
        ' Nothing is handled as DBNull before any type test.
        If value Is Nothing Then Return DBNull.Value.SydadexSerialize
        If TypeOf value Is ICommonBusinessItem Then
            Return DirectCast(value, IBusinessItem).NameWithGuid
        ElseIf TypeOf value Is IExpression Then
            Return DirectCast(value, IExpression).RenreVoWithGuids
        ElseIf TypeOf value Is ISydadexConsulta Then
            Dim consulta = DirectCast(value, ISydadexConsulta)
            ' The query text is parsed against the query's own catalog, so its names can be
            ' resolved to GUIDs.
            Return consulta.RenreVo.ToExpression(consulta.Catalog).RenreVoWithGuids
        Else
            Return SydadexSerialize(value)
        End If
    End Function

End Module
