Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IDdlColumnExtractor
    ''' <summary>The source gives the columns of its tables from their DDL (ExtensionesParaTranspilar.AreDdlColumnsExtracted).</summary>
    ReadOnly Property AreDdlColumnsExtracted As Boolean
End Interface
