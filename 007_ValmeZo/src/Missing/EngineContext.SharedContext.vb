Imports Sydadex.Sql

' The ISharedContext members EngineContext did not implement yet (TranspileContext reads them through its EngineContext).
Partial Public Class EngineContext

    Private _Replacements As List(Of Replacement)
    ''' <summary>Those set on this context, else those of its environment.</summary>
    Public Property Replacements As List(Of Replacement) Implements ISharedContext.Replacements
        Get
            Return If(_Replacements, EtlEnvironment?.Replacements)
        End Get
        Set(value As List(Of Replacement))
            _Replacements = value
        End Set
    End Property

    Private _DataSources As IEnumerable(Of IDataSource)
    ''' <summary>Those set on this context, else the connections of its environment.</summary>
    Public Property DataSources As IEnumerable(Of IDataSource) Implements ISharedContext.DataSources
        Get
            Return If(_DataSources, EtlEnvironment?.Connections)
        End Get
        Set(value As IEnumerable(Of IDataSource))
            _DataSources = value
        End Set
    End Property

    Private Property SharedParseOptions As IParseOptions Implements ISharedContext.ParseOptions
        Get
            Return ParseOptions
        End Get
        Set(value As IParseOptions)
            ParseOptions = CType(value, ParseOptions)
        End Set
    End Property

End Class
