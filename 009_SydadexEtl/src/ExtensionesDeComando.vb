' Turns an existing command into the application's execute command by giving it the shared
' ExecuteCommandId and a play icon, then returns the same instance so calls can be chained.
Imports Sydadex.Etl
Imports DorsaVel

Namespace Sydadex.Etl
Public Module ExtensionesDeComando

    <Runtime.CompilerServices.Extension>
    Public Function SetAsExecuteCommand(c As Comando) As Comando

        c.Id = Application.ExecuteCommandId
        c.Icono = Recursos.BitmapImage("/Resources/img/16x16/media_play.png")
        Return c

    End Function

End Module
End Namespace
