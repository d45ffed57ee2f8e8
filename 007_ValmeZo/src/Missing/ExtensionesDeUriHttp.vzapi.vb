Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

''' <summary>
''' RenreVoExecutionRequest.ExecuteQuery(dataUrl): the request's RenreVo posted to a data server, as
''' ExtensionesDeUriHttp.DownloadDataTable does for an ExecutionAction (QueryRequest body, the context's timeout).
''' </summary>
Public Module ExtensionesDeUriHttpRequest

    <Extension>
    Public Function DownloadDataTable(uri As Uri, req As RenreVoExecutionRequest) As DataTable
        Dim engine = req.TranspilingContext
        Dim body As New QueryRequest With {
            .RenreVo = req.RenreVo,
            .ParseOptions = New ParseOptions With {.AllowGrainExpansion = (engine?.ParseOptions?.AllowGrainExpansion).ByDefaultFalse()}
        }
        Dim tmp = uri.DownloadStringFromServer(HttpMethod.Post, body.JsonSerialize, (engine?.Timeout).ZeroIfNull)
        Dim tb = tmp.ToDataTable
        tb.SetExtendedProperty(Of DataTable)(TableExtendeProperties.TableSchema, Nothing)
        tb.SetExtendedProperty(TableExtendeProperties.RenreVo, req.RenreVo)
        tb.AcceptChanges()
        Return tb
    End Function

End Module
