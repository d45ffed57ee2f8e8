''' <summary>
''' Contiene los nodos de menu a visualizar en la pantalla de Login
''' </summary>
Public Interface ILoginNodesSource
    ''' <summary>
    ''' Read-write, so a source can replace the whole list at once.
    ''' </summary>
    Property ListaEntradasMenu As List(Of Sydadex.Sql.EntradaMenu)
End Interface
