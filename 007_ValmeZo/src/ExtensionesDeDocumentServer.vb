''' <summary>
''' Clears both update timestamps on a document server.
''' </summary>
Public Module ExtensionesDeDocumentServer
  <System.Runtime.CompilerServices.Extension>
  Friend Sub ResetUpdateTime(ByVal server As IDocumentServer)
    server.LastTimeCatalogsUpdated = Nothing
    server.LastTimeReportsUpdated = Nothing
  End Sub
End Module
