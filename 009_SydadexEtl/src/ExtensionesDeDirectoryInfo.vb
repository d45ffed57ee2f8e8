' Builds the command list shown for a folder. A "new" entry carries sub-commands that create text,
' SQL, markdown mail, export job, importation job and API service files in that folder, and other
' entries copy the folder path or open its location. Each creation path asks for a target file
' through a save dialog that starts in the folder and is limited to one extension, and stops if
' the dialog returns Nothing. Job and API files are kept only after their editor panel confirms.
' The optional handler receives the new file so the caller can react to it.
Imports System.Collections.Generic
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports Sydadex.Etl.View

Namespace Sydadex.Etl
Friend Module ExtensionesDeDirectoryInfo
    ''' <summary>
    ''' For the api extension, the API service editor dialog gets the chosen file and project, and
    ''' newfileHandler runs only if the dialog returns True. Other extensions go through CreateFile
    ''' and are opened in an editor when control is set, but newfileHandler is not called for them.
    ''' </summary>
    Private Sub NewFile(dir As IO.DirectoryInfo, p As Proyecto, fileExtension As FileExtensions, control As FrameworkElement,
                  newfileHandler As Action(Of IO.FileInfo))
        Dim o As New Wpf.SaveFileDialogOptions
        With o
            .Extensions = {fileExtension}
            .InitialDirectory = dir
            .Title = ValmeZo.Language.Literals.NewFile
        End With
        Dim fi = Wpf.SaveFileDialog.SelectFile(o)
        If fi IsNot Nothing Then
            If fileExtension = FileExtensions.api Then
                If Etl.View.PanelApiServiceEditor.ShowDialog(fi, p) Then
                    If newfileHandler IsNot Nothing Then
                        newfileHandler(fi)
                    End If
                End If
            Else
                Common.ExtensionesDeFileInfo.CreateFile(fi)
                If control IsNot Nothing Then
                    Etl.View.ExtensionesDeTabla.AbrirEnEditor(control, fi)
                End If
            End If
        End If
    End Sub
    Private Sub NewExportJob(dir As IO.DirectoryInfo, p As Proyecto, newfileHandler As Action(Of IO.FileInfo))
        Dim o As New Wpf.SaveFileDialogOptions
        With o
            .Extensions = {FileExtensions.job}
            .InitialDirectory = dir
            .Title = ValmeZo.Language.Literals.NewJob
        End With
        Dim fi = Wpf.SaveFileDialog.SelectFile(o)
        If fi IsNot Nothing Then
            ' The job name is the chosen file name without its extension, so "ventas.job" gives
            ' "ventas". The serialized job is written only if the export job panel returns True,
            ' so cancelling the panel writes nothing.
            Dim j As New Common.ExportJobAction With {.Name = fi.NameWithoutExtension}
            If Wpf.Paneles.PanelExportJob.Show(j, p.CatalogsDefinitions) Then
                Sql.ExtensionesDeFileInfo.WriteText(fi, SydadexSerialize(j))
                If newfileHandler IsNot Nothing Then
                    newfileHandler(fi)
                End If
            End If
        End If
    End Sub

    Private Sub NewImportationJob(dir As IO.DirectoryInfo, p As Proyecto, newfileHandler As Action(Of IO.FileInfo))
        Dim o As New Wpf.SaveFileDialogOptions
        With o
            .Extensions = {FileExtensions.job}
            .InitialDirectory = dir
            .Title = ValmeZo.Language.Literals.NewJob
        End With
        Dim fi = Wpf.SaveFileDialog.SelectFile(o)
        If fi IsNot Nothing Then
            ' Same flow as the export job, but with a bulk action edited in the data model diagram
            ' panel, which also receives the target file and the project.
            Dim j As New Common.BulkAction With {.Name = fi.NameWithoutExtension}
            If Etl.View.PanelDataModelDiagram.Show(j, fi, p) Then
                Sql.ExtensionesDeFileInfo.WriteText(fi, SydadexSerialize(j))
                If newfileHandler IsNot Nothing Then
                    newfileHandler(fi)
                End If
            End If
        End If
    End Sub

    Private Sub NewMarkdownMail(dir As IO.DirectoryInfo, control As FrameworkElement,
                                newfileHandler As Action(Of IO.FileInfo))
        Dim o As New Wpf.SaveFileDialogOptions
        With o
            .Extensions = {FileExtensions.md}
            .InitialDirectory = dir
            .Title = ValmeZo.Language.Literals.NewMarkdownMail
        End With

        Dim fi = Wpf.SaveFileDialog.SelectFile(o)
        If fi IsNot Nothing Then
            ' The mail text starts with a header block between two "---" lines holding Subject,
            ' From and To. A blank line and a localized greeting and sample body follow.
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("---")
            ' The localized "Subject:" literal is reused with its trailing colon trimmed, so the
            ' colon is written only once.
            sb.AppendLine($"Subject: {ValmeZo.Language.Literals.SubjectColon.TrimEnd(":"c)}")
            sb.AppendLine($"From: ""{ValmeZo.Language.Literals.YourName}"" your@mail.com".NoTranslate)
            sb.AppendLine($"To: mail@address.com".NoTranslate)

            sb.AppendLine("---")
            sb.AppendLine()
            sb.AppendLine($"{ValmeZo.Language.Literals.Hello},")
            sb.AppendLine()
            sb.AppendLine($"{ValmeZo.Language.Literals.ThisIsASampleTextYouCanAddTablesToTheMailContentUsingTheButtonTablesBetweenQuotes}")

            ' The file is written and reported to the handler before it is opened in the editor.
            Sql.ExtensionesDeFileInfo.WriteText(fi, sb.ToString)
            If newfileHandler IsNot Nothing Then
                newfileHandler(fi)
            End If

            Etl.View.ExtensionesDeTabla.AbrirEnEditor(control, fi)
        End If

    End Sub

    ''' <summary>
    ''' Yields four items in order: the "new" menu with eight sub-commands, copy path, a Nothing
    ''' item, and open location. As an iterator it builds fresh commands on each enumeration, and
    ''' every lambda captures dir, p, control and newfileHandler.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function Commands(dir As IO.DirectoryInfo, p As Proyecto,
                                      control As FrameworkElement,
                                      newfileHandler As Action(Of IO.FileInfo)) As IEnumerable(Of Wpf.Comando)

        ' Only the "new job..." sub-command has an enabled check, which requires control and its
        ' MainViewModel to be present. The JSON viewer opens without using the folder.
        Yield New Wpf.Comando(New Wpf.CommandOptions With {.Name = ValmeZo.Language.Literals._New,
                                   .CanExecute = Function(a) True,
                                   .SubCommands = {New Wpf.Comando(ValmeZo.Language.Literals.NewTextFile, Sub() NewFile(dir, p, FileExtensions.Txt, control, newfileHandler)),
                                                   New Wpf.Comando(ValmeZo.Language.Literals.NewSqlFile, Sub() NewFile(dir, p, FileExtensions.Sql, control, newfileHandler)),
                                                   New Wpf.Comando(ValmeZo.Language.Literals.NewMarkdownMail, Sub() NewMarkdownMail(dir, control, newfileHandler)),
                                                   New Wpf.Comando(ValmeZo.Language.Literals.NewExportJob, Sub() NewExportJob(dir, p, newfileHandler)),
                                                   New Wpf.Comando(ValmeZo.Language.Literals.NewImportationJobBulkBetweenParentheses, Sub() NewImportationJob(dir, p, newfileHandler)),
                                                   New Wpf.Comando($"{ValmeZo.Language.Literals.NewJob}...", Sub() control.MainViewModel.NewJobFile, Function() control?.MainViewModel IsNot Nothing),
                                                   New Wpf.Comando(ValmeZo.Language.Literals.JsonViewer, Sub() Wpf.Paneles.PanelJsonViewer.ShowDialog),
                                                   New Wpf.Comando(ValmeZo.Language.Literals.ApiService, Sub() NewFile(dir, p, FileExtensions.api, control, newfileHandler))}})
        ' Copying the path and opening the location are enabled only when dir is not Nothing.
        yield new Wpf.Comando(ValmeZo.Language.Literals.CopyFolderPath, Sub() Wpf.SystemClipboard.Copy(dir.FullName), Function() dir IsNot Nothing)
        ' Consumers of this sequence must accept a Nothing item between the copy and open
        ' commands.
        yield Nothing
        yield New Wpf.Comando(ValmeZo.Language.Literals.OpenLocation, Sub() Common.ExtensionesDeDirectoryInfo.OpenInExplorer(dir), Function() dir IsNot Nothing)
    End Function
End Module
End Namespace
