' Gives a SydadexFile its icon and its context-menu commands. The icon depends on the file kind,
' and the commands are those of the underlying FileInfo followed by delete, which asks for
' confirmation first, and exclude from the project.
Imports System.Windows.Media
Imports ValmeZo
Imports DorsaVel

Namespace Sydadex.Etl.View
Friend Module ExtensionesDeSydadexFile

    <Runtime.CompilerServices.Extension>
    Public Sub AskDelete(cronofile As SydadexFile)
        ' The file is deleted only after the user confirms, and the question shows its full path.
        If UserInteraction.Question({ValmeZo.Language.Literals.AskEnsureWantDeleteTheFile, cronofile.FileInfo.FullName}) Then
            cronofile.Delete()
        End If
    End Sub


    <Runtime.CompilerServices.Extension>
    Public Function Icon(sydadexFile As SydadexFile) As ImageSource
        ' The workflow check comes first, so a file that is both a workflow and a strategy file
        ' gets the step icon; any other file uses its FileInfo icon.
        Return If(sydadexFile.EsWorkflow, Recursos.BitmapImage("/Resources/img/16x16/step.png"),
                  If(sydadexFile.IsStrategyFile, Recursos.BitmapImage("/Resources/img/16x16/lightbulb_on.png"),
                 sydadexFile.FileInfo.Icono))
    End Function

    <Runtime.CompilerServices.Extension>
    Iterator Public Function Commands(sydadexFile As SydadexFile, codeView As CodeView, p As Proyecto) As IEnumerable(Of Comando)

        ' originFile is Nothing when sydadexFile is Nothing. The Delete and Exclude entries then
        ' report that they cannot execute.
        Dim originFile = sydadexFile?.FileInfo

        For Each x In originFile.Commands(codeView, p, Nothing)
            Yield x
        Next

        Yield New Comando(ValmeZo.Language.Literals.Delete, Sub() AskDelete(sydadexFile), Function() originFile IsNot Nothing)
        ' A Nothing entry sits between Delete and Exclude, so consumers of this sequence must
        ' accept Nothing items.
        Yield Nothing
        Yield New Comando(ValmeZo.Language.Literals.ExcludeFromTheProject, Sub() sydadexFile.Exclude(), Function() originFile IsNot Nothing)

    End Function

End Module
End Namespace
