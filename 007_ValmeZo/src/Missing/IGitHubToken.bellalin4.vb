Imports System.Runtime.CompilerServices

Public Module ExtensionesDeGitHubToken

    ''' <summary>
    ''' A token is usable when one is configured and holds a value; Nothing is not valid.
    ''' </summary>
    <Extension> Public Function IsValid(token As IGitHubToken) As Boolean
        Return token IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(token.Token)
    End Function

End Module
