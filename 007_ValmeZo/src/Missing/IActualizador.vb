Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IActualizador
    Event RequestUpdateEvent As EventHandler
End Interface
