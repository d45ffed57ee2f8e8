Imports Sydadex.Sql

<SDL("Info")>
Public Class PublicInfo
    ''' <summary>
    ''' Shared and writable, so changing it changes the address that every later Create call
    ''' reads.
    ''' </summary>
    Public Shared PublicInfoUrl As New Uri("http://www.product-info.example/info_v4.txt")

    Public Property SydadexServer As Uri
    Public Property Setups As Uri


    ''' <summary>
    ''' Downloads and deserializes on every call. Any failure is rethrown as SydadexException
    ''' naming the address, with the original error as the inner exception.
    ''' </summary>
    Shared Function Create() As PublicInfo
        Try
            Return PublicInfoUrl.SydadexDeserialize(Of PublicInfo)()
        Catch ex As Exception
            Throw New Sql.SydadexException(String.Format(Language.Literals.CouldNotAccessToParameter, PublicInfoUrl), ex)
        End Try
    End Function
End Class
