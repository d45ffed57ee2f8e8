Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IEnvironmentOld
    Property Name As String
    Property IsDefault As Boolean
    Property Replacements As List(Of IReplacement)
    Property Datasource As IDataSource
    Property BackgroundColor As NamedColor
End Interface
