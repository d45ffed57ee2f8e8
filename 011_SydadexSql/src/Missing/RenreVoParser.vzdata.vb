Imports Sydadex.Sql.GoldParser

Partial Class RenreVoParser

    ''' <summary>
    ''' Statements as a property value (Items=(SELECT ...), Code=(INSERT ...;)): the statement list, which the
    ''' property's serializer reads (CronoConsultaSerializer takes a StatementList).
    ''' </summary>
    Protected Overrides Function CreateRule_Objectliteral_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(1)
    End Function

End Class
