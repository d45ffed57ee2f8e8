Imports Sydadex.Sql

''' <summary>
''' Represents the set of columns which define the standard SQL (SELECT  columns.expression AS columns.Name )
''' </summary>
<SDL("QUERY")>
<DontSerializeDefaultProperties>
Public Interface IQuery
    ''' <summary>
    ''' Columns that make up the query SELECT.  Each column occupies a line in
    ''' XML and is defined uniquely by the column  Expression.
    ''' </summary>
    Property Columns As IEnumerable(Of IQueryColumn)

    Property FinalFilter As FinalFilter

    '<OBSOLETEEN2015
    <DontSerializeEmpty>
    Property Predicates As IEnumerable(Of IQueryPredicateBase)

    ''' <summary>The query is a bundle of others (DataPanel reads it on its PanelQuery).</summary>
    Property IsBundled As Boolean

    '>OBSOLETEEN2015

End Interface
