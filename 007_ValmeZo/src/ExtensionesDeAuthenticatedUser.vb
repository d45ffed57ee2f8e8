' Extension methods that build default SQL parse options, with cross joins allowed and the
' caller's identity bound to an @USER variable, plus checks for anonymous users. Both public
' overloads reduce their user to a string id and pass it to one private builder.
Imports Sydadex.Sql
Public Module ExtensionesDeAuthenticatedUser


    <Runtime.CompilerServices.Extension> Public Function DefaultParseOptions(user As AuthenticatedUser) As ParseOptions
        Return DefaultParseOptions(user?.Username)
    End Function
    <Runtime.CompilerServices.Extension> Public Function DefaultParseOptions(dwhUser As DwhUser) As ParseOptions
        Return DefaultParseOptions(dwhUser?.UserEmail)
    End Function
    Private Function DefaultParseOptions(userId As String) As ParseOptions
        Dim userVariable As ISqlVariable = New SqlVariable("@USER", CronoConvert.CreateExpression(userId))
        Return New ParseOptions With {.AllowCrossJoins = True, .Variables = {userVariable}.SkipNulls.ToList().NullIfEmpty()}
    End Function


    <Runtime.CompilerServices.Extension> Public Function AnonymousIfNull(user As AuthenticatedUser) As AuthenticatedUser
        Return user.IfIsNull(AuthenticatedUser.DefaultAnonymous)
    End Function

    <Runtime.CompilerServices.Extension> Public Function IsAnonymous(user As AuthenticatedUser) As Boolean
        ' A Nothing user stops at the first test, so the second never dereferences it.
        Return user?.Username Is Nothing OrElse user.Username = "?"
    End Function

End Module
