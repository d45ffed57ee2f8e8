Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel

Namespace Sydadex.Etl.View
''' <summary>
''' Commands of a data model's node (the root of a data model diagram's table tree).
''' </summary>
Friend Module ExtensionesDeDataModel

    ''' <summary>
    ''' A model that is a job (a bulk load) runs in the project; other models (a database, a schema) only show their tables.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Iterator Function Commands(model As IDataModel, p As Proyecto, from As FrameworkElement) As IEnumerable(Of Comando)
        If TypeOf model Is EngineAction Then
            Yield New Comando(Literals.Execute, Sub() p.ExecuteInteractive(CType(model, EngineAction))).SetAsExecuteCommand
        End If
    End Function

End Module
End Namespace
