' Lets the user pick a directory, or a file to open or save, on a document server in a modal
' panel. Each shared entry point finds the root of the given location, builds the panel, shows it
' with VentanaBase.MostrarVentana and, once accepted, reads SelectedDirectory or builds a file
' from the name box through SelectedFile. The tree fills lazily: each node holds a Nothing
' placeholder until its first expansion, and SelectInTree walks down by localizator prefix to
' preselect the initial directory. A new tree selection refills the file list, and picking a file
' copies its name into the name box, which GuardarCambios requires to be non-blank for file
' dialogs.
Namespace Paneles

    ''' <summary>
    ''' Picks a directory or a file of a document server: a tree of the directories under the root of the given location,
    ''' the files of the selected directory that have the extension, and (to save) the name of the new file.
    ''' </summary>
    Public Class PanelSelectServerLocation
        Inherits PanelBase

        Private ReadOnly Tree As New TreeView With {.MinWidth = 220, .MinHeight = 300}
        Private ReadOnly FilesList As New ListBox With {.MinWidth = 250, .DisplayMemberPath = "FileName"}
        Private ReadOnly NameBox As New TextBox With {.Margin = New Thickness(0, 4, 0, 0)}
        ''' <summary>
        ''' Without a value ShowFiles lists every file ("*") and SelectedFile adds no extension to a
        ''' typed name.
        ''' </summary>
        Private ReadOnly Extension As FileExtensions?
        ''' <summary>
        ''' When False the file list is never added or filled, and GuardarCambios ignores the name
        ''' box.
        ''' </summary>
        Private ReadOnly SelectFiles As Boolean

        Private Sub New(root As IDirectoryLocation, initial As IDirectoryLocation, extension As FileExtensions?, selectFiles As Boolean, saving As Boolean, fileName As String)
            MyBase.New(root?.Localizator)
            Me.Extension = extension
            Me.SelectFiles = selectFiles
            Dim panel As New DockPanel With {.Margin = New Thickness(4)}
            ' DockPanel docks children in the order they are added, so the name box goes first to
            ' take the full width of the bottom edge before the tree takes the left side.
            If saving Then
                NameBox.Text = fileName
                DockPanel.SetDock(NameBox, Dock.Bottom)
                panel.Children.Add(NameBox)
            End If
            DockPanel.SetDock(Tree, Dock.Left)
            panel.Children.Add(Tree)
            ' Added last and undocked, the list fills the space right of the tree.
            If selectFiles Then
                panel.Children.Add(FilesList)
                AddHandler FilesList.SelectionChanged, Sub()
                                                           ' The items come from GetFiles in ShowFiles, so the
                                                           ' cast to FileLocation holds for any selected item.
                                                           If FilesList.SelectedItem IsNot Nothing Then NameBox.Text = DirectCast(FilesList.SelectedItem, FileLocation).FileName
                                                       End Sub
                ' A double-click on a file accepts the panel just as the accept button does.
                AddHandler FilesList.MouseDoubleClick, Sub() If FilesList.SelectedItem IsNot Nothing Then Aceptar()
            End If
            ' With no root the tree stays empty, SelectedDirectory is Nothing and GuardarCambios
            ' never accepts.
            If root IsNot Nothing Then
                Dim rootItem = NewNode(root)
                Tree.Items.Add(rootItem)
                rootItem.IsExpanded = True
                SelectInTree(rootItem, initial)
            End If
            ' The handler is attached only after SelectInTree has chosen the initial node, so the
            ' explicit ShowFiles call below fills the list once for that node.
            AddHandler Tree.SelectedItemChanged, Sub() ShowFiles()
            ShowFiles()
        End Sub

        Private Function NewNode(dir As IDirectoryLocation) As TreeViewItem
            ' The root may have no DirectoryName, so its localizator is shown instead.
            Dim item As New TreeViewItem With {.Header = If(dir.DirectoryName, dir.Localizator), .Tag = dir}
            ' The placeholder gives the node an expander arrow before its subdirectories are read.
            item.Items.Add(Nothing) ' placeholder until expanded
            AddHandler item.Expanded, Sub(s, e)
                                          ' A single Nothing item means the node is not loaded
                                          ' yet, so later collapse and expand keep the loaded
                                          ' children; as Expanded bubbles up from nested items,
                                          ' the check also stops a loaded parent from reloading
                                          ' when a child expands.
                                          If item.Items.Count = 1 AndAlso item.Items(0) Is Nothing Then
                                              item.Items.Clear()
                                              ' Each subdirectory gets its own placeholder, so one
                                              ' expansion reads only one level.
                                              For Each subDir In dir.GetDirectories().OrderBy(Function(d) d.DirectoryName)
                                                  item.Items.Add(NewNode(subDir))
                                              Next
                                          End If
                                      End Sub
            Return item
        End Function

        ''' <summary>Expands the tree down to the initial directory (matched by localizator) and selects it.</summary>
        Private Sub SelectInTree(item As TreeViewItem, initial As IDirectoryLocation)
            item.IsSelected = True
            If initial Is Nothing Then Return
            ' Trailing separators are removed on both sides, so "srv/a/b/" and "srv/a/b" compare
            ' equal.
            Dim target = initial.Localizator.TrimEnd("/"c, "\"c)
            Do
                Dim dir = DirectCast(item.Tag, IDirectoryLocation)
                If dir.Localizator.TrimEnd("/"c, "\"c).Equals(target, StringComparison.OrdinalIgnoreCase) Then Exit Do
                ' Setting IsExpanded raises Expanded, whose handler replaces the placeholder, so
                ' Items holds real nodes for the lookup that follows.
                item.IsExpanded = True
                ' Example: target "srv/a/b" under root "srv": the root does not match, its child
                ' "srv/a" is a prefix and gets selected, then its child "srv/a/b" equals the
                ' target and the loop ends.
                Dim nextItem = item.Items.OfType(Of TreeViewItem).FirstOrDefault(Function(i) target.StartsWith(DirectCast(i.Tag, IDirectoryLocation).Localizator.TrimEnd("/"c, "\"c), StringComparison.OrdinalIgnoreCase))
                ' With no matching child the deepest node reached stays selected.
                If nextItem Is Nothing Then Exit Do
                item = nextItem
                item.IsSelected = True
            Loop
        End Sub

        Private ReadOnly Property SelectedDirectory As IDirectoryLocation
            Get
                Return TryCast(TryCast(Tree.SelectedItem, TreeViewItem)?.Tag, IDirectoryLocation)
            End Get
        End Property

        Private Sub ShowFiles()
            If Not SelectFiles Then Return
            Dim dir = SelectedDirectory
            ' Only files directly in the selected directory are listed, sorted by name.
            Dim pattern = If(Extension.HasValue, Extension.Value.Pattern, "*")
            FilesList.ItemsSource = If(dir Is Nothing, Nothing, dir.GetFiles(pattern, IO.SearchOption.TopDirectoryOnly).OrderBy(Function(f) f.FileName).ToList)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' SelectDirectory needs only a directory; the file dialogs also need a non-blank name.
            Return SelectedDirectory IsNot Nothing AndAlso (Not SelectFiles OrElse Not String.IsNullOrWhiteSpace(NameBox.Text))
        End Function

        Private Function SelectedFile() As FileLocation
            Dim name = NameBox.Text.Trim
            ' Example: "report" with DefaultExtension ".sql" becomes "report.sql"; TrimStart keeps
            ' one dot whether or not the default extension starts with one, and "a.txt" stays as
            ' typed.
            If Extension.HasValue AndAlso String.IsNullOrEmpty(IO.Path.GetExtension(name)) Then name &= "." & Extension.Value.DefaultExtension.TrimStart("."c)
            Return SelectedDirectory.CombineFile(name)
        End Function

        Private Shared Function RootOf(location As ILocation) As IDirectoryLocation
            ' A file location starts from its parent directory, a directory from itself; FindRoot
            ' then gives the server root the tree starts at.
            Dim dir = If(TryCast(location, IDirectoryLocation), location?.ParentDirectory)
            Return dir?.FindRoot
        End Function

        ''' <summary>A directory of the document server of defaultLocation, or Nothing when cancelled.</summary>
        Public Shared Function SelectDirectory(defaultLocation As IDirectoryLocation, extension As FileExtensions?) As IDirectoryLocation
            ' The directory given is both the source of the root and the node selected at start.
            Dim p As New PanelSelectServerLocation(RootOf(defaultLocation), defaultLocation, extension, False, False, Nothing)
            Return If(VentanaBase.MostrarVentana(p), p.SelectedDirectory, Nothing)
        End Function

        ''' <summary>A file to write (a new name or an existing file, confirmed when askOverwrite), or Nothing when cancelled.</summary>
        Public Shared Function SaveDialog(defaultLocation As FileLocation, fileName As String, extension As FileExtensions?, askOverwrite As Boolean) As FileLocation
            Dim p As New PanelSelectServerLocation(RootOf(defaultLocation), defaultLocation?.ParentDirectory, extension, True, True, If(fileName, defaultLocation?.FileName))
            ' The same panel is shown again with its tree selection and name kept, until the user
            ' cancels or accepts a file.
            Do
                If Not VentanaBase.MostrarVentana(p) Then Return Nothing
                Dim file = p.SelectedFile()
                ' The file is returned when overwrite is not asked, when it does not exist yet, or
                ' when the user agrees to replace it.
                If Not (askOverwrite AndAlso file.Exists) OrElse UserInteraction.Question(String.Format(Literals.ParameterAlreadyExistsAskWantReplaceIt, file.FileName)) Then Return file
            Loop
        End Function

        ''' <summary>An existing file (when mustExist), or Nothing when cancelled.</summary>
        Public Shared Function OpenDialog(defaultLocation As FileLocation, fileName As String, extension As FileExtensions?, mustExist As Boolean) As FileLocation
            ' The same arguments as SaveDialog, so the name box is shown and a file name can be
            ' typed.
            Dim p As New PanelSelectServerLocation(RootOf(defaultLocation), defaultLocation?.ParentDirectory, extension, True, True, If(fileName, defaultLocation?.FileName))
            Do
                If Not VentanaBase.MostrarVentana(p) Then Return Nothing
                Dim file = p.SelectedFile()
                ' With mustExist a missing file reopens the panel without any message.
                If Not mustExist OrElse file.Exists Then Return file
            Loop
        End Function

    End Class

End Namespace
