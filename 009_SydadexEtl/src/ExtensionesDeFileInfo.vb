' Builds the context-menu commands for a file in an ETL project and carries out the actions those
' commands start. Commands yields an Open entry first, then entries picked by the file's
' extension, encrypt and decrypt entries for sql and unknown files, clipboard and shell entries,
' and a closing group picked by extension again, with Nothing items yielded between groups.
' Encrypting and decrypting are refused while the CodeView has an editor open on the file;
' otherwise they prompt the user, rewrite the file in place and call the optional handler so the
' caller can react to the change. Job files also get Jobcommands, which runs the job through the
' project or through an external console.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports System.IO
Imports Sydadex.Etl.View

Namespace Sydadex.Etl
Module ExtensionesDeFileInfo

    ''' <summary>
    ''' The editor's tabs open the text files of an ETL project (the EtlFiles group: sql, job, md, api...), backups and
    ''' files of no known extension (CodeView reads "query.sql.bak" as "query.sql"); the system opens the rest.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function CanBeOpenedInEtlTextEditor(ext As FileExtensions) As Boolean
        If ext.IsIn(FileExtensions.bak, FileExtensions.Unknown) Then Return True
        ' Only the first extension of the value is tested, prefixed with "*" to match the wildcard
        ' form of the patterns; a value with no extensions gives "*" & Nothing, which is just "*".
        Return FileExtensions.EtlFiles.Patterns.Contains("*" & ext.Extensions.FirstOrDefault)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub ShowDataModelDiagram(fs As FileInfo, project As Proyecto)
        ' A Nothing result means no data model was read, and then no diagram is shown and no error
        ' is raised.
        Dim m As IDataModel = fs.TryCronoDeserialize(Of IDataModel)
        If m IsNot Nothing Then
            View.PanelDataModelDiagram.Show(m, project)
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Private Sub OpenJobExecutionPanel(file As FileInfo, proyecto As Proyecto)
        ' The job file is deserialized into an action that the project runs interactively; this
        ' backs the ExecuteThisJob command in Jobcommands.
        Dim action = file.ToFileLocation.CronoDeserializeAction()
        proyecto.ExecuteInteractive(action)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub OpenSendMailJob(md As FileInfo, proyecto As Proyecto)
        If md.IsMarkdown Then
            Dim action As New SendMarkdownMailAction(md)
            proyecto.ExecuteInteractive(action)
        Else
            ' A file that is not markdown raises an exception instead of returning quietly.
            Throw New NotExpectedException(Literals.ItIsNotAMarkdownMail)
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function IsTempFilename(file As FileInfo) As Boolean
        ' A leftover backup: "report.sql.bak" (its name without extension, "report.sql", contains a dot)
        ' yields True, while "report.bak" yields False. A null file gives False.
        Return file IsNot Nothing AndAlso file.FileExtension = FileExtensions.bak AndAlso file.NameWithoutExtension.Contains(".")
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub EncryptFileAskingPassword(file As FileInfo, codeView As View.CodeView, onFileChangedHandler As Action(Of FileInfo))
        ' A found editor means the file is open in a tab, and the file is then left untouched so
        ' it is not rewritten on disk beneath that editor.
        Dim editor = codeView.BuscarEditor(file)
        If editor IsNot Nothing Then
            UserInteraction.Box(Literals.YouMustCloseTheFileBeforeEncryptingOrDecriptingIt)
        Else
            ' Called with no further arguments, this resolves to the private one-argument
            ' overload, which does the prompting and the rewrite.
            If file.EncryptFileAskingPassword() Then
                If onFileChangedHandler IsNot Nothing Then onFileChangedHandler(file)
            End If
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub DecryptFileAskingPasswordIfNeeded(file As FileInfo, codeView As View.CodeView, onFileChangedHandler As Action(Of FileInfo))
        Dim editor = codeView.BuscarEditor(file)
        If editor IsNot Nothing Then
            UserInteraction.Box(Literals.YouMustCloseTheFileBeforeEncryptingOrDecriptingIt)
        Else
            If file.DecryptFileAskingPasswordIfNeeded() Then
                ' The file is now plain text, so its stored password is removed from the project's
                ' PasswordManager.
                codeView.Proyecto.PasswordManager.DeletePassword(file.ToFileLocation)
                If onFileChangedHandler IsNot Nothing Then onFileChangedHandler(file)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks a new password (typed twice) and rewrites the file encrypted with it under the YAML header that
    ''' IsEncrypted reads. False when the user cancels.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Private Function EncryptFileAskingPassword(file As FileInfo) As Boolean
        If Not UserInteraction.Question(Literals.TheFileWillBeEncryptedAndEnteringThePasswordWillBeRequiredToOpenItOrModifyItsContent) Then Return False
        Dim password = Paneles.PanelSetPassword.Show()
        If Not password.IsAccepted Then Return False
        ' The whole text is read, encrypted and written back over the same file in one step.
        Sql.ExtensionesDeFileInfo.WriteText(file, file.ReadAllText.EncryptWithYamlHeader(password.Value))
        Return True
    End Function

    ''' <summary>
    ''' Rewrites an encrypted file as plain text: a file encrypted without a password is decrypted at once, else the
    ''' password is asked. False when the file is not encrypted, the user cancels or the password is wrong.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Private Function DecryptFileAskingPasswordIfNeeded(file As FileInfo) As Boolean
        ' Both statements after Then belong to the single-line If, so the message and the False
        ' result happen only for a file that is not encrypted.
        If Not file.IsEncrypted Then UserInteraction.Box(Literals.TheFileIsNotEncrypted) : Return False
        If Not UserInteraction.Question(String.Format(Literals.AskEnsureYouWantToDecryptFileParameterBetweenQuotes, file.Name)) Then Return False
        ' The YAML header is stripped and the remaining lines joined, leaving the single cipher
        ' string that the checks and Decrypt work on.
        Dim text = file.ReadAllText.RemoveYamlJoinAllLines
        Dim plain As String
        ' Text encrypted without a password is decrypted at once, without showing the password
        ' panel.
        If text.IsEncryptedWithoutPassword Then
            plain = text.Decrypt()
        Else
            Dim password = Paneles.PanelPasswordField.Show(New Paneles.PanelPasswordFieldOptions With {
                                                             .WindowTitle = Literals.DocumentPassword,
                                                             .Information = Literals.ThisDocumentIsProtectedWithPassword})
            If Not password.IsAccepted Then Return False
            Try
                ' Only BadPasswordException is caught here: its message is shown and False
                ' returned with the file unchanged, while any other exception propagates to the
                ' caller.
                plain = text.Decrypt(password.Value)
            Catch ex As BadPasswordException
                UserInteraction.Box(ex) : Return False
            End Try
        End If
        ' The file is overwritten only after decryption has succeeded.
        Sql.ExtensionesDeFileInfo.WriteText(file, plain)
        Return True
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ReadFileHandlingEncryption(file As FileInfo, p As Proyecto) As ReadFileOutput
        ' The reader gets the project's PasswordManager, the same store from which a password is
        ' deleted once its file is decrypted.
        Return New ReadFileOutput(file, p.PasswordManager)
    End Function

    <Runtime.CompilerServices.Extension()>
    Private Sub GenerateApiServiceCache(file As FileInfo, p As Proyecto)
        Dim action As New GenerateApiCacheAction With {.ServiceLocation = file.FullName}
        ' Nothing is prepended to the project's file store names, so the dropdown for
        ' FileStoreName also offers no store at all.
        Dim meta As New Dictionary(Of String, PropertyDisplayMetadata) From {
                        {"FileStoreName", New PropertyDisplayMetadata With {
                            .AvailableOptions = p.AvailableFileStoresNames.Prepend(Nothing)}
                        }
                   }
        ' Only FileStoreName and DeleteAll are editable; the cache action runs only when the
        ' dialog returns True.
        If Paneles.PanelEditObject.ShowDialog(action, New Paneles.PanelEditObjectOptions With {.Title = Literals.Cache,
                                                                                              .DisplayProperties = {"FileStoreName", "DeleteAll"},
                                                                                              .PropertiesMetadata = meta
                                                                                              }) Then
            p.ExecuteInteractive(action)
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function Commands(File As FileInfo, codeView As View.CodeView, p As Proyecto, Optional onFileChangedHandler As Action(Of FileInfo) = Nothing) As IEnumerable(Of Comando)

        ' Each enable function is a lambda, so the existence check runs again whenever the
        ' command's state is evaluated, not once when the list is built.
        Yield New Comando(Literals.Open,
                      Sub() codeView.AbrirFichero(File),
                      Function() File IsNot Nothing AndAlso Sql.ExtensionesDeFileInfo.ExistsNow(File)) With {
                         .Id = "OpenInEditor"
                        }
        Dim x = File.FileExtension
        ' At most one extension-specific entry is added here, two for api files; the display,
        ' json, api and CSV entries carry no enable function.
        Select Case x
            Case FileExtensions.job
                Yield New Comando(Literals.OpenInWindow,
                                  Sub() codeView.OpenJobEditor(File),
                                  Function() File IsNot Nothing AndAlso Sql.ExtensionesDeFileInfo.ExistsNow(File))
            Case FileExtensions.display
                Yield New Comando(Literals.OpenInWindow,
                                  Sub() File.ToFileLocation.EditDisplayFile(p.CreateEngineContext, p.CatalogsDefinitions)) With {
                                      .Icono = Recursos.BitmapImage("/Resources/img/16x16/pencil.png")
                                  }
            Case FileExtensions.json
                Yield New Comando(Literals.OpenInWindow,
                                  Sub() Paneles.PanelJsonViewer.ShowDialog(File.ReadAllText, File.ToFileLocation)) With {
                                        .Icono = Recursos.BitmapImage("/Resources/img/16x16/view.png")
                                        }

            Case FileExtensions.api
                Yield New Comando(Literals.OpenInWindow,
                                  Sub() PanelApiServiceEditor.ShowDialog(File, p))

                Yield New Comando(Literals.GenerateCache, Sub() GenerateApiServiceCache(File, p))

            Case FileExtensions.CSV
                Yield New Comando(Literals.OpenInWindow,
                                  Sub() Wpf.ExtensionesDeFileInfo.EditCSV(File))
        End Select

        ' The encrypt and decrypt predicates are opposites, so for sql and unknown files exactly
        ' one of the two is enabled at any time.
        If x.IsIn(FileExtensions.Sql, FileExtensions.Unknown) Then
            Yield Nothing

            Yield New Comando(Literals.Encrypt,
                      Sub() File.EncryptFileAskingPassword(codeView, onFileChangedHandler),
                      Function() Not File.IsEncrypted()) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/lock.png"), .BindVisibility = True}

            Yield New Comando(Literals.Decrypt,
                      Sub() File.DecryptFileAskingPasswordIfNeeded(codeView, onFileChangedHandler),
                      Function() File.IsEncrypted()) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/lock_open.png"), .BindVisibility = True}

        End If
        Yield Nothing

        Yield New Comando(Literals.CopyFileFullPath, Sub() SystemClipboard.Copy(File.FullName), Function() File IsNot Nothing)
        Yield New Comando(Literals.CopyFileName, Sub() SystemClipboard.Copy(File.Name), Function() File IsNot Nothing)
        Yield New Comando(Literals.CopyFolderPath, Sub() SystemClipboard.Copy(File.DirectoryName), Function() File IsNot Nothing)
        Yield Nothing
        ' This command needs the file's folder to exist, not the file itself.
        Yield New Comando(Literals.OpenFileLocation, Sub() Common.ExtensionesDeFileInfo.OpenInExplorer(File), Function() File IsNot Nothing AndAlso File.Directory?.ExistsNow())
        Yield New Comando(Literals.OpenInTextEditor, Sub() File.OpenWithTextEditor(), Function() File IsNot Nothing AndAlso Sql.ExtensionesDeFileInfo.ExistsNow(File))
        Yield New Comando(Literals.OpenInDefaultApplication, Sub() File.Start, Function() File IsNot Nothing AndAlso Sql.ExtensionesDeFileInfo.ExistsNow(File))

        ' Job files get the job commands, CSV files get the import; any other file may get
        ' SendMail, and only a file that is not a markdown mail may get ShowDataModel. JSON here
        ' and json above name the same member, since VB identifiers ignore case.
        If x = FileExtensions.job Then
            For Each cmd In Jobcommands(File, p)
                Yield cmd
            Next
        ElseIf x = FileExtensions.CSV Then
            Yield Nothing

            ' The import runs a BulkCsvAction on the file's location through the project's
            ' interactive execution, with no enable function.
            Yield New Comando(Literals.ImportCsv, Sub() p.ExecuteInteractive(New BulkCsvAction(File.ToFileLocation)), Nothing) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/media_play.png")}

        Else
            If File.IsMarkdownMail Then
                Yield New Comando(Literals.SendMail, Sub() OpenSendMailJob(File, p), Function() File IsNot Nothing)
            ElseIf x = FileExtensions.JSON Then
                Yield New Comando(Literals.ShowDataModel,
                              Sub() File.ShowDataModelDiagram(p),
                              Nothing) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/branch.png")}

            End If

        End If

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function Jobcommands(File As FileInfo, proyecto As Proyecto) As IEnumerable(Of Comando)

        ' The leading Nothing sets the job entries apart from the commands yielded before them.
        Yield Nothing

        Dim action As New Comando(Literals.ExecuteThisJob, Sub() OpenJobExecutionPanel(File, proyecto), Function() File IsNot Nothing)
        ' The command is passed through SetAsExecuteCommand, and the returned value is what gets
        ' yielded.
        Yield ExtensionesDeComando.SetAsExecuteCommand(action)

        ' The console submenu appears only on a 64-bit system and only when a "crono" executable
        ' is found; its two entries differ only in the run32 or run verb placed before the job
        ' file's full path.
        If System.Environment.Is64BitOperatingSystem Then
            Dim pathconsole = Common.Files.FindExecutable("crono")
            If Common.ExtensionesDeFileInfo.IsNotNullAndExists(pathconsole) Then
                Yield New Comando(Literals.ExecuteOnCommandLine, {
                    New Comando("Crono Console x86 (32 bits)", Sub() pathconsole.Start($"run32 {File.FullName.EntrecomillaDoble}".NoTranslate), Nothing),
                    New Comando("Crono Console x64 (64 bits)", Sub() pathconsole.Start($"run {File.FullName.EntrecomillaDoble}".NoTranslate), Nothing)
                         }) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/console.png")}
            End If
        End If

    End Function

End Module
End Namespace
