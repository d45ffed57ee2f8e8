Imports Sydadex.Sql
Imports System.Text.Json.Serialization

<SDL("ENVIRONMENT")>
<ObsoleteName("ENVIROMENT")>
Public Interface IEnvironment
    Property Name As String
    ''' <summary>
    ''' Cada elemento se reemplazará por otro
    ''' </summary>
    Property Replacements As List(Of IReplacement)
    '''<summary>descriptor de conexion</summary>
    Property Datasource As IDataSource
    Property BackgroundColor As NamedColor
    Property IsDefault As Boolean
End Interface
