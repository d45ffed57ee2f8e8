' Shows a folder tree whose children are loaded on first expansion. Selecting a folder loads its
' rules into the Authorizations editor: from Changed if already edited in this window, otherwise
' from the folder's config file header. Every later change to the editor's value is stored in
' Changed under the current folder, except while ShowSelected is loading. On accept, only the
' folders in Changed are written.
Namespace Paneles

    ''' <summary>
    ''' The folder rules of a whole directory tree: the tree of folders, and the rules of the selected folder (its config
    ''' file's "Auth" header property) edited with the given users; every folder changed is written on accept.
    ''' </summary>
    Public Class PanelManageDirectoryLocationFullTreeAuthorizations
        Inherits PanelBase

        Private ReadOnly Tree As New TreeView With {.MinWidth = 250, .MinHeight = 350}
        Private ReadOnly Editor As New Controls.Authorizations
        ''' <summary>
        ''' Keyed by the location objects held in the nodes' Tag, so going back to an edited folder
        ''' shows its pending rules, not the file's.
        ''' </summary>
        Private ReadOnly Changed As New Dictionary(Of IDirectoryLocation, IEnumerable(Of IAuthorization))
        Private Current As IDirectoryLocation
        ''' <summary>
        ''' True while ShowSelected fills the editor, so that filling is not mistaken for an edit.
        ''' </summary>
        Private Loading As Boolean

        Private Sub New(root As IDirectoryLocation, manager As IUserAuthorizationsManager)
            MyBase.New(Literals.Authorizations)
            Editor.AuthorizationsManager = manager
            Dim panel As New DockPanel With {.Margin = New Thickness(4)}
            DockPanel.SetDock(Tree, Dock.Left)
            panel.Children.Add(Tree)
            panel.Children.Add(Editor)
            Items.Add(panel)
            If root IsNot Nothing Then
                Dim rootItem = NewNode(root)
                Tree.Items.Add(rootItem)
                ' The root opens at once, which loads its first level of subfolders.
                rootItem.IsExpanded = True
            End If
            AddHandler Tree.SelectedItemChanged, Sub() ShowSelected()
            ' The editor's Authorizations dependency property is watched through its descriptor,
            ' so every new value is noticed.
            Dim descriptor = ComponentModel.DependencyPropertyDescriptor.FromProperty(Controls.Authorizations.AuthorizationsProperty, GetType(Controls.Authorizations))
            descriptor.AddValueChanged(Editor, Sub()
                                                   ' Changes made with no folder selected, or while
                                                   ' loading, are not recorded.
                                                   If Not Loading AndAlso Current IsNot Nothing Then Changed(Current) = Editor.Authorizations
                                               End Sub)
        End Sub

        Private Function NewNode(dir As IDirectoryLocation) As TreeViewItem
            Dim item As New TreeViewItem With {.Header = If(dir.DirectoryName, dir.Localizator), .Tag = dir}
            ' The Nothing placeholder makes the node expandable. The check below replaces it only
            ' on the first expansion, so subfolders are listed once.
            item.Items.Add(Nothing) ' placeholder until expanded
            AddHandler item.Expanded, Sub(s, e)
                                          If item.Items.Count = 1 AndAlso item.Items(0) Is Nothing Then
                                              item.Items.Clear()
                                              ' Subfolders are shown sorted by name.
                                              For Each subDir In dir.GetDirectories().OrderBy(Function(d) d.DirectoryName)
                                                  item.Items.Add(NewNode(subDir))
                                              Next
                                          End If
                                      End Sub
            Return item
        End Function

        Private Sub ShowSelected()
            ' A selection that is not a folder node leaves Current as Nothing, and rules then
            ' stays Nothing.
            Current = TryCast(TryCast(Tree.SelectedItem, TreeViewItem)?.Tag, IDirectoryLocation)
            Loading = True
            Dim rules As IEnumerable(Of IAuthorization) = Nothing
            ' A hit in Changed fills rules directly. On a miss, the rules are read from the header
            ' property under AuthKey.
            If Current IsNot Nothing AndAlso Not Changed.TryGetValue(Current, rules) Then
                rules = Current.ConfigFile.TryReadHeaderProperty(Of IEnumerable(Of IAuthorization))(AuthenticatedUser.AuthKey)
            End If
            ' The editor gets a fresh list built from the rules after EmptyIfNull.
            Editor.Authorizations = rules.EmptyIfNull.ToList
            Loading = False
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            For Each entry In Changed
                ' Each edited folder is written under the same AuthKey that ShowSelected reads,
                ' even if its rules were edited back to what they were.
                entry.Key.WriteHeaderProperty(AuthenticatedUser.AuthKey, entry.Value.EmptyIfNull.ToList)
            Next
            Return True
        End Function

        Public Shared Function Show(root As IDirectoryLocation, manager As IUserAuthorizationsManager) As Boolean
            Return VentanaBase.MostrarVentana(New PanelManageDirectoryLocationFullTreeAuthorizations(root, manager))
        End Function

    End Class

End Namespace
