Imports Sydadex.Sql

''' <summary>
''' The Sydadex$ views are crono views (Sql's ICronoView: ColumnNames, RenreVo): the engine expands them by their
''' NameAttribute like the others.
''' </summary>
Public Interface ISydadexView
    Inherits ICronoView
End Interface
