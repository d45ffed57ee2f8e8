' Holds the folder-rule editing UI. Two entry points hand PanelAutorizacion a user source: the
' users of a binding, or Active Directory. ControlGestionarAutorizaciones builds its list, toolbar
' and check row in code. It reads Authorizations and CheckUserName from its DataContext by
' binding, and its buttons run commands that it looks up by name on that DataContext at click
' time. When a DataContext lacks a command, the click does nothing. ShowGroupUsers searches a user
' tree by name and opens the matching group or user in PanelMostrarNodos.
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports System.Windows.Input
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Windows
Imports System.Windows.Controls
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace View

    ''' <summary>Edits one folder rule choosing among the users of a binding (Mixed_Google sites).</summary>
    Public Class PanelAuthorizationGoogle
        ''' <summary>
        ''' When the binding or its Properties is Nothing, the ?. chain hands the manager Nothing as
        ''' its users. The Boolean is whatever PanelAutorizacion.Show returns.
        ''' </summary>
        Public Shared Function Show(auth As IAuthorization, binding As BindingConfiguration) As Boolean
            Return PanelAutorizacion.Show(auth, New SpecificUsersAuthorizationsManager(binding?.Properties?.Users))
        End Function
    End Class

    ''' <summary>Edits one folder rule choosing among the Active Directory users and groups.</summary>
    Public Class PanelAutorizacionDesdeActiveDirectory
        Inherits PanelAutorizacion

        Public Sub New(auth As IAuthorization)
            ' The base constructor receives a new Active Directory manager for each panel, so the
            ' panel always lists the users and groups as they are when it opens.
            MyBase.New(auth, New ActiveDirectoryUserAuthorizationsManager)
        End Sub
    End Class

    ''' <summary>
    ''' The rules of a folder (DataContext: PanelAutorizacionesCarpeta's Clon): the list with add / modify / users of the
    ''' selected rule, and a check of the rule that applies to a user.
    ''' </summary>
    Public Class ControlGestionarAutorizaciones
        Inherits UserControl

        ''' <summary>The user to check, and the rule that applies to it (set by the handler).</summary>
        Public Class CheckEventArgs
            Inherits EventArgs
            Public Sub New(checkedName As String)
                Me.CheckedName = checkedName
            End Sub
            Public ReadOnly Property CheckedName As String
            ''' <summary>
            ''' The command handler fills Result while Execute runs. Nothing means no rule was
            ''' found, and the check shows it as Undefined.
            ''' </summary>
            Public Property Result As IAuthorization
        End Class

        Private ReadOnly Lista As New ListBox With {.MinHeight = 150}
        Private ReadOnly CheckResult As New TextBlock With {.Margin = New Thickness(0, 4, 0, 0)}

        Public Sub New()
            ' The path is relative to the DataContext, so assigning a new Clon re-points the list
            ' without rebuilding the control.
            Lista.SetBinding(ListBox.ItemsSourceProperty, New Binding("Authorizations"))
            Dim buttons As New ToolBar
            ' Add is given no ListBox, so it always runs with a Nothing parameter. Edit and Users
            ' pass Lista, so they run only when an item is selected and receive that item.
            buttons.Items.Add(CommandButton(Literals.Add, "AddCommand", Nothing))
            buttons.Items.Add(CommandButton(Literals.Edit, "ModifyCommand", Lista))
            buttons.Items.Add(CommandButton(Literals.Users, "ShowAuthUsersCommand", Lista))
            ' Double-clicking repeats the Edit button, with the same guard against an empty
            ' selection.
            AddHandler Lista.MouseDoubleClick, Sub() If Lista.SelectedItem IsNot Nothing Then Execute("ModifyCommand", Lista.SelectedItem)

            Dim userBox As New TextBox With {.MinWidth = 200}
            ' TwoWay with PropertyChanged pushes every keystroke to CheckUserName, so a command
            ' that reads it sees the current text.
            userBox.SetBinding(TextBox.TextProperty, New Binding("CheckUserName") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            Dim selectUser As New Button With {.Content = "..."}
            AddHandler selectUser.Click, Sub() Execute("SelectUserCommand", userBox.Text)
            Dim check As New Button With {.Content = Literals.Check}
            AddHandler check.Click, Sub()
                                        Dim args As New CheckEventArgs(userBox.Text)
                                        ' Execute is synchronous, so Result is read only after the
                                        ' handler has set it. If the command is missing or
                                        ' CanExecute is False, Result stays Nothing and shows
                                        ' Undefined.
                                        Execute("CheckUserPermissionCommand", args)
                                        CheckResult.Text = If(args.Result Is Nothing, AccessType.Undefined.ToString, args.Result.ToString)
                                    End Sub
            Dim checkPanel As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(0, 6, 0, 0)}
            checkPanel.Children.Add(userBox)
            checkPanel.Children.Add(selectUser)
            checkPanel.Children.Add(check)

            Dim panel As New DockPanel
            DockPanel.SetDock(buttons, Dock.Top)
            ' CheckResult is added before checkPanel, and both are docked at the bottom, so the
            ' result line sits at the very bottom with the check row above it.
            DockPanel.SetDock(CheckResult, Dock.Bottom)
            DockPanel.SetDock(checkPanel, Dock.Bottom)
            panel.Children.Add(buttons)
            panel.Children.Add(CheckResult)
            panel.Children.Add(checkPanel)
            ' Lista is added last, and a DockPanel fills the remaining space with its last child
            ' by default, so the list takes the middle.
            panel.Children.Add(Lista)
            Content = panel
        End Sub

        Private Function CommandButton(text As String, command As String, selectionOf As ListBox) As Button
            Dim b As New Button With {.Content = text}
            AddHandler b.Click, Sub()
                                    ' A Nothing selectionOf marks a command that needs no selected
                                    ' item.
                                    If selectionOf Is Nothing Then
                                        Execute(command, Nothing)
                                    ElseIf selectionOf.SelectedItem IsNot Nothing Then
                                        Execute(command, selectionOf.SelectedItem)
                                    End If
                                End Sub
            Return b
        End Function

        ''' <summary>Runs the named command of the DataContext (a Clon exposes the panel's properties).</summary>
        Private Sub Execute(command As String, parameter As Object)
            Dim cmd As ICommand = Nothing
            Try
                ' The property is read late-bound by its name. A DataContext without that member
                ' throws MissingMemberException, which is swallowed so the button simply does
                ' nothing.
                cmd = CallByName(DataContext, command, CallType.Get)
            Catch ex As MissingMemberException
            End Try
            ' CanExecute gets the same parameter that Execute will receive, so a command can
            ' refuse a particular item.
            If cmd IsNot Nothing AndAlso cmd.CanExecute(parameter) Then cmd.Execute(parameter)
        End Sub

        ''' <summary>Shows the users of the group named name under root (or the user of that name).</summary>
        Public Shared Sub ShowGroupUsers(root As IUserGroup, name As String)
            Dim found = FindByName(root, name)
            ' An unknown name shows nothing and raises no error.
            If found Is Nothing Then Return
            ' The CType to Nodo gives both branches of If a common type. A group is shown with its
            ' members; anything else is shown as a single user.
            Dim node As Nodo = If(TypeOf found Is IUserGroup, CType(New NodeUserGroup(DirectCast(found, IUserGroup)), Nodo), New NodeUser(found))
            PanelMostrarNodos.Mostrar(name, node)
        End Sub

        Private Shared Function FindByName(group As IUserBase, name As String) As IUserBase
            If group Is Nothing Then Return Nothing
            ' The search is a depth-first, pre-order walk with an ordinal, case-insensitive name
            ' match, and the first match wins. For example, with the name "sales", a root named
            ' "Sales" returns the root before its children are searched.
            If String.Equals(group.Name, name, StringComparison.OrdinalIgnoreCase) Then Return group
            Dim asGroup = TryCast(group, IUserGroup)
            If asGroup Is Nothing Then Return Nothing
            ' EmptyIfNull lets a group whose Users is Nothing count as having no children.
            For Each child In asGroup.Users.EmptyIfNull
                Dim found = FindByName(child, name)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

End Namespace
