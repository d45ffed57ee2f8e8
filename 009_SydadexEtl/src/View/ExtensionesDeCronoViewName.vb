Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl.View
    ''' <summary>
    ''' The query over all the rows of an engine view named by its CronoViewName (the files call the enum
    ''' SydadexViewName): the view's name is the one its Name attribute gives, crono$ and the member.
    ''' </summary>
    Public Module ExtensionesDeCronoViewName
        <Extension>
        Public Function SelectAllSql(view As CronoViewName, filter As String) As String
            Return ExtensionesDeIForeignKey.SelectAllSql(New NameAttribute(view).Name.ToIdentifier, filter)
        End Function
    End Module
End Namespace
