Imports Sydadex.Sql

''' <summary>
''' Declares no members of its own; cube items cast to it to read Format.
''' </summary>
Public Interface ICommonBusinessItem
    Inherits IBusinessItem
End Interface
