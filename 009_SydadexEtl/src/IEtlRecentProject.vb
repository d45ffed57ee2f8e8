Namespace Sydadex.Etl

    ''' <summary>
    ''' A recent project of the ETL editor: the folder it stands for.
    ''' </summary>
    Public Interface IEtlRecentProject
        Function DirectoryInfo() As IO.DirectoryInfo
    End Interface

End Namespace
