Imports Sydadex.Sql

Public Interface IDisplayColumn

    ''' <summary>
    ''' Both members are read-only and marked NoSerialize.
    ''' </summary>
    <NoSerialize>
    ReadOnly Property IsUsable As Boolean

    <NoSerialize>
    ReadOnly Property ListOfValues As List(Of Object)

End Interface
