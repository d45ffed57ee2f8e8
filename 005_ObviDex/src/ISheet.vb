' Declares the contract for a sheet, which has a layout, visibility, an image, documentation,
' predicates and a propagation mode.
Imports ValmeZo
Imports Sydadex.Sql
Imports Sydadex.Sql.Expressions
Imports System.Collections.Generic

<SDL("SHEET")>
Public Interface ISheet
    Inherits ICommonSheet, IDocumentableTreeItem
    ''' <summary>
    ''' Overloads redeclares Guid and Name, hiding the inherited members that share their name and
    ''' signature.
    ''' </summary>
    Overloads Property Guid As String
    Overloads Property Name As String

#Region "Serialized properties"
    Property Image As IImageBytes
    Property Layout() As Layout
    Property IsVisible() As Boolean
    Property PropagationMode As PropagationMode
    Property Predicates As ISydadexConsulta

    Property SheetPredicates As IEnumerable(Of IQueryPredicateBase)

#Region "Additional Information"
    Property Documentation As String
#End Region

#End Region

End Interface
