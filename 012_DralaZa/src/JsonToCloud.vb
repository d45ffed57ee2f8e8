' Engine action that runs a query, serialises the resulting DataTable to indented JSON and writes
' that text to a target file location. It comes with extension methods that serialise a DataTable
' or an evaluated ExpressionDictionary to JSON.
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports Sydadex.Sql
Imports Newtonsoft.Json

<SDL("JSON TO CLOUD")>
<Category("Web")>
Public Class JsonToCloudAction
    Inherits EngineAction

    Public Property Connection As IDataSource
    Public Property Data As ISydadexConsulta
    Public Property Target As IFileLocation

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)
        Dim bytes = Json(engine)
        Me.Target.WritePublicText(bytes)
    End Sub

    Public Function Json(engine As EngineContext) As String
        ' When engine is Nothing, the null-conditional passes Nothing as the fallback connection.
        Dim cnx = Me.Connection.IfIsNull(engine?.Connection) 'Usar la conexión del soft o la especificada en el objeto
        Return Me.Data.Execute(cnx).ToJsonString()
    End Function
End Class

Public Module ExtensionesDeDataTable
    <Extension>
    Public Function ToJsonString(dt As DataTable) As String
        Return JsonConvert.SerializeObject(dt, Formatting.Indented)
    End Function
End Module

Public Module ExtensionesDeExpressionDictionary
    <Extension>
    Public Function ToJson(edic As ExpressionDictionary, engine As EngineContext) As String
        ' The dictionary is evaluated against the engine first, so the JSON holds the resulting
        ' values rather than the expressions.
        Return JsonConvert.SerializeObject(edic.Evaluate(engine), Formatting.Indented)
    End Function
End Module
