' Hosts the project's open file editors as tabs and keeps a back/forward history of which tab was
' selected and at which line. Selection changes from the tab control are copied into the read-only
' TabSeleccionado property, whose change callback trims forward history, records a
' NavegationReference and raises SelectedTabChanged. Opening a file reuses the editor found by
' BuscarEditor or reads the file and picks an editor type by extension, then selects it and can
' jump to a line. The IsNavigating flag, shared by Navegar and the selection callback, keeps
' history replay from being recorded as new history.
Imports System.Windows
Imports ValmeZo
Imports DevExpress.Xpf.Core
Imports Sydadex.Etl.View.FileEditorSDL
Imports DorsaVel.Controls
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Sydadex.Etl.View
    Partial Public Class CodeView
        Inherits System.Windows.Controls.UserControl

        ''' <summary>
        ''' Registered read-only, so only this class can set it: False when the project changes, and
        ''' from HasSessionDeclarations in UpdateSessionDeclarationsStatus.
        ''' </summary>
        Private Shared ReadOnly IsCheckedSessionDeclarationsStatementsPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(IsCheckedSessionDeclarationsStatements), GetType(Boolean), GetType(CodeView), New FrameworkPropertyMetadata(False))
        Public Shared ReadOnly IsCheckedSessionDeclarationsStatementsProperty As DependencyProperty = IsCheckedSessionDeclarationsStatementsPropertyKey.DependencyProperty
        Public ReadOnly Property IsCheckedSessionDeclarationsStatements As TabBase
            Get
                Return GetValue(IsCheckedSessionDeclarationsStatementsProperty)
            End Get
        End Property

        Public Shared ReadOnly ProyectoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Proyecto), GetType(Proyecto), GetType(CodeView), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf Proyecto_Cambiado)))
        Public Property Proyecto As Proyecto
            Get
                Return GetValue(ProyectoProperty)
            End Get
            Set(ByVal value As Proyecto)
                SetValue(ProyectoProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Replacing the project resets the session-declarations flag and clears every tab, so
        ''' editors from the previous project do not stay open.
        ''' </summary>
        Private Shared Sub Proyecto_Cambiado(ByVal obj As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim view As CodeView = obj

            view.SetValue(IsCheckedSessionDeclarationsStatementsPropertyKey, False)
            view.Tabs.Clear()
        End Sub

        ''' <summary>
        ''' Written only by tabFicheros_SelectionChanged, so it mirrors the tab control's selection;
        ''' its change callback maintains the navigation history.
        ''' </summary>
        Private Shared ReadOnly TabSeleccionadoPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(TabSeleccionado), GetType(TabBase), GetType(CodeView), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf TabSeleccionado_Cambiado)))
        Public Shared ReadOnly TabSeleccionadoProperty As DependencyProperty = TabSeleccionadoPropertyKey.DependencyProperty
        Public ReadOnly Property TabSeleccionado As TabBase
            Get
                Return GetValue(TabSeleccionadoProperty)
            End Get
        End Property

        ''' <summary>
        ''' Selection goes through the tab control, so its SelectionChanged handler and then the
        ''' history callback run as a consequence.
        ''' </summary>
        Private Sub SelectTab(tab As TabBase)
            tabControl.SelectedIndex = tabControl.Items.IndexOf(tab)
        End Sub

        ''' <summary>
        ''' One history entry: a tab plus the caret line captured when the entry was created or last
        ''' refreshed. Line stays Nothing for tabs that are not FileEditorBase, so IrALinea then
        ''' skips the jump.
        ''' </summary>
        Private Class NavegationReference
            Public ReadOnly Tab As TabBase
            Public Line As Integer?
            Public Sub New(tab As TabBase)
                Me.Tab = tab
                UpdateLine()
            End Sub
            Public Sub UpdateLine()
                If TypeOf Tab Is FileEditorBase Then
                    ' Stores the caret row plus one, the value later handed back to IrALinea; a
                    ' caret at row 9 is stored as 10.
                    Line = CType(Tab, FileEditorBase).Editor.Position.Y + 1
                End If
            End Sub
            Public Overrides Function ToString() As String
                Return $"{MyBase.ToString}: Line: {Line}; Tab: {CType(Tab, System.Windows.Controls.Control)?.ToString}"
            End Function
        End Class

        ''' <summary>
        ''' Outside replay, a null selection empties the history; otherwise entries after the
        ''' current index are dropped, the last remaining entry's line is refreshed so going back
        ''' returns to where the caret was, and the new tab is appended. With [A,B,C] at index 0,
        ''' selecting D gives [A,D] at index 1. During replay Navegar has already set the index, so
        ''' only command state and the event are updated.
        ''' </summary>
        Private Shared Sub TabSeleccionado_Cambiado(ByVal obj As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim editor As CodeView = obj
            If Not editor.IsNavigating Then
                If e.NewValue Is Nothing Then
                    editor.ListaNavegacion.Clear()
                Else
                    'borramos entradas futuras
                    For Each ref In editor.ListaNavegacion.Skip(editor.IndiceNavegacion + 1).ToList
                        editor.ListaNavegacion.Remove(ref)
                    Next

                    If editor.ListaNavegacion.LastOrDefault IsNot Nothing Then
                        editor.ListaNavegacion.LastOrDefault.UpdateLine()
                    End If
                    editor.ListaNavegacion.Add(New NavegationReference(e.NewValue))
                End If

                ' After the history is cleared this is -1, so both back and forward report they
                ' cannot run.
                editor.IndiceNavegacion = editor.ListaNavegacion.Count - 1
            End If
            editor.CheckNavigationEnabled()

            editor.RaiseSelectedTabChanged(e.NewValue, e.OldValue)
        End Sub
        Public ReadOnly Property EditSessionDeclarationsCommand As New Wpf.Comando(AddressOf EditSessionDeclarations)
        Public Property App As App
        Public ReadOnly Property Tabs As System.Windows.Controls.ItemCollection
            Get
                Return tabControl.Items
            End Get
        End Property
        ''' <summary>
        ''' History ordered oldest first; IndiceNavegacion is the current entry and IsNavigating is
        ''' True only while Navegar selects or reopens a tab.
        ''' </summary>
        Private ListaNavegacion As New List(Of NavegationReference)
        Private IndiceNavegacion As Integer
        Private IsNavigating As Boolean
        Private Sub EditSessionDeclarations()
            ' The status flag is refreshed only when the edit reports True.
            If Proyecto.EditSessionDeclarations Then
                UpdateSessionDeclarationsStatus()
            End If
        End Sub

        Private Sub UpdateSessionDeclarationsStatus()
            ' With no project the null-propagating call yields Nothing, which If turns into False.
            SetValue(IsCheckedSessionDeclarationsStatementsPropertyKey, If(Proyecto?.HasSessionDeclarations, False))
        End Sub

        ''' <summary>
        ''' Saves, through each tab's view model, only tabs that are both modified and marked to be
        ''' saved, then reselects the tab that was active before the loop.
        ''' </summary>
        Friend Sub GuardarTodo()
            Dim panelActivo As TabBase = TabSeleccionado

            For Each tab As TabBase In EditoresAbiertos()
                If tab.EstaModificado AndAlso tab.DebeGuardarse Then
                    CType(tab.DataContext, TabViewModelBase).Guardar()
                End If
            Next
            SelectTab(panelActivo)
        End Sub
        Public Function AlgunFicheroModificado() As Boolean
            Return EditoresAbiertos.Where(Function(fe) fe.DebeGuardarse AndAlso fe.EstaModificado).Count <> 0
        End Function
        ''' <summary>
        ''' Copied to a list so the result does not change when tabs are added or closed afterwards.
        ''' </summary>
        Friend Function EditoresAbiertos() As IEnumerable(Of TabBase)
            Return (From t As Object In Tabs
                    Let edit As TabBase = t
                    Where edit IsNot Nothing
                    Select edit).ToList
        End Function

        ''' <summary>
        ''' Filters open tabs by the runtime type of their DataContext; the query is evaluated
        ''' lazily.
        ''' </summary>
        Friend Function ViewModels(Of T As {TabViewModelBase})() As IEnumerable(Of T)
            Return (From ed In EditoresAbiertos()
                    Where TypeOf CType(ed, TabBase).DataContext Is T
                    Select CType(CType(ed, TabBase).DataContext, T))
        End Function
        Friend Sub AbrirFichero(sydadexFile As SydadexFile, numLinea As Integer?)
            AbrirFichero(sydadexFile.FileInfo, numLinea)
        End Sub
        Friend Sub AbrirFichero(fi As IO.FileInfo, numLinea As Integer?)
            AbrirFichero(fi)
            IrALinea(numLinea)
        End Sub

        ''' <summary>
        ''' Always uses the SDL editor, whatever the extension or Ctrl state; an existing editor for
        ''' the file is reused, and a file that is not correctly read leaves the selection
        ''' unchanged.
        ''' </summary>
        Friend Sub OpenJobEditor(file As System.IO.FileInfo)
            Dim editor As TabBase = BuscarEditor(file)

            If editor Is Nothing Then
                Dim output = ExtensionesDeFileInfo.ReadFileHandlingEncryption(file, Proyecto)
                If Not output.IsCorrectlyRead Then Exit Sub
                editor = New FileEditorSDL(output, App)
                Me.Tabs.Add(editor)
            End If

            SelectTab(editor)
        End Sub


        ''' <summary>
        ''' Layout is forced first so that a just-added editor has been laid out before the jump.
        ''' </summary>
        Private Sub IrALinea(numLinea As Integer?)
            If TypeOf TabSeleccionado Is FileEditorBase AndAlso numLinea.HasValue Then
                Dim eb As FileEditorBase = TabSeleccionado
                eb.UpdateLayout()
                eb.IrALinea(numLinea.Value)
            End If
        End Sub


        ''' <summary>
        ''' Nothing opens a new untitled SQL tab, a missing file shows a message, and an extension
        ''' the text editor cannot open is passed to Start instead of getting a tab.
        ''' </summary>
        Friend Sub AbrirFichero(fi As IO.FileInfo)
            If fi Is Nothing Then
                NuevoFicheroTemporal()
                Exit Sub
            End If

            If Not fi.ExistsNow Then
                UserInteraction.Box(String.Format(Literals.FileNotFoundParameter, fi.FullName))
                Exit Sub
            End If

            If Not fi.FileExtension.CanBeOpenedInEtlTextEditor Then
                fi.Start()
                Exit Sub
            End If

            Dim editor As TabBase = BuscarEditor(fi)

            If editor Is Nothing Then
                Dim ext As Common.FileExtensions = fi.FileExtension
                ' For an unrecognised extension the last dot segment is dropped and the rest is
                ' classified, so "load.sql.bak" is treated as ".sql".
                If ext = Common.FileExtensions.Unknown Then
                    ext = fi.FullName.Split(".").AllButLast.Join(".").ToFileInfo.FileExtension
                End If
                Dim output = ExtensionesDeFileInfo.ReadFileHandlingEncryption(fi, Proyecto)

                If Not output.IsCorrectlyRead Then Exit Sub
                ' Job files get the SDL editor only while Ctrl is held; otherwise they, like every
                ' extension other than md and Api, open in the SQL editor.
                If {FileExtensions.job}.Contains(ext) AndAlso Device.IsControlKeyDown Then
                    editor = New FileEditorSDL(output, App)

                ElseIf ext = Common.FileExtensions.md Then
                    editor = New FileEditorMD(output, App)
                ElseIf ext = Common.FileExtensions.Api Then
                    editor = New FileEditorApiService(output, App)
                Else
                    editor = New FileEditorSQL(output, App)
                End If
                Me.Tabs.Add(editor)
            End If

            SelectTab(editor)
        End Sub

        Friend Sub NuevoFicheroTemporal()
            ' Passing Nothing gives an SQL editor with no file behind it.
            Dim editor As New FileEditorSQL(Nothing, App)
            AddNewTab(editor)
        End Sub
        Friend Sub NewJob(t As Type)
            Dim editor As New FileEditorSDL(t, App)
            AddNewTab(editor)
        End Sub

        Private Sub AddNewTab(tab As TabBase)
            Tabs.Add(tab)
            SelectTab(tab)
        End Sub

        ''' <summary>
        ''' Returns the first tab implementing IFileEditor whose File IsSameFile as fi, or Nothing
        ''' when none matches.
        ''' </summary>
        Public Function BuscarEditor(fi As IO.FileInfo) As TabBase
            Return (From t As TabBase In Tabs
                    Let editor = TryCast(t, IFileEditor)
                    Where editor IsNot Nothing AndAlso editor.File.IsSameFile(fi)
                    Select editor).FirstOrDefault
        End Function
        ''' <summary>
        ''' Refreshes the session-declarations flag and asks each file-backed view model to check
        ''' its file for external changes.
        ''' </summary>
        Public Sub RevisarModificacionesExternas()
            UpdateSessionDeclarationsStatus()
            For Each tab As TabBase In Tabs
                If TypeOf tab.DataContext Is FileViewModel Then
                    CType(tab.DataContext, FileViewModel).RevisarModificacionExterna()
                End If
            Next
        End Sub


        Public Property NavegarAtrasCommand As New Wpf.Comando(AddressOf NavegarAtras, AddressOf PuedeAtras)
        Public Property NavegarAdelanteCommand As New Wpf.Comando(AddressOf NavegarAdelante, AddressOf PuedeAdelante)
        ''' <summary>
        ''' Before leaving the newest entry its line is refreshed, so going forward again returns to
        ''' the current caret. An open tab is selected and scrolled with IsNavigating set, so the
        ''' selection callback does not rewrite the history. A closed file editor whose file still
        ''' exists is reopened at the saved line.
        ''' </summary>
        Private Sub Navegar(indice As Integer)
            If IndiceNavegacion = ListaNavegacion.Count - 1 AndAlso ListaNavegacion.Count > 0 Then
                ListaNavegacion.Last.UpdateLine()
            End If
            Dim ref As NavegationReference = ListaNavegacion.ElementAt(indice)
            If Tabs.Contains(ref.Tab) Then
                IsNavigating = True
                IndiceNavegacion = indice
                SelectTab(ref.Tab)
                IrALinea(ref.Line)
                IsNavigating = False
            Else
                If TypeOf ref.Tab Is FileEditorBase Then
                    Dim tab = CType(ref.Tab, FileEditorBase)
                    If tab.File IsNot Nothing AndAlso tab.File.Exists Then
                        IsNavigating = True
                        IndiceNavegacion = indice
                        AbrirFichero(tab.File, ref.Line)
                        IsNavigating = False
                    Else
                        If IndiceNavegacion > indice Then
                            IndiceNavegacion = indice
                        End If
                        ' The entry of a file that no longer exists is removed. With [A,B,C] at
                        ' index 2, going back to B with B's file deleted sets the index to 1 and
                        ' leaves [A,C], so index 1 still points at C.
                        ListaNavegacion.Remove(ref)
                    End If
                ElseIf IndiceNavegacion > indice AndAlso indice > ListaNavegacion.Count Then
                    Navegar(indice - 1)
                ElseIf IndiceNavegacion < indice AndAlso indice < ListaNavegacion.Count Then
                    Navegar(indice + 1)
                End If
            End If
        End Sub
        Private Sub NavegarAtras()
            Navegar(IndiceNavegacion - 1)
        End Sub
        Private Function PuedeAtras() As Boolean
            ' Back is available from the second entry onward.
            Return IndiceNavegacion > 0
        End Function

        Private Sub NavegarAdelante()
            Navegar(IndiceNavegacion + 1)
        End Sub
        Private Function PuedeAdelante() As Boolean
            ' Forward is available only while entries exist after the current one.
            Return IndiceNavegacion < ListaNavegacion.Count - 1
        End Function
        ''' <summary>
        ''' Makes both commands re-query CanExecute; called after every selection change so their
        ''' enabled state follows the history.
        ''' </summary>
        Private Sub CheckNavigationEnabled()
            NavegarAtrasCommand.RaiseCanExecuteChanged()
            NavegarAdelanteCommand.RaiseCanExecuteChanged()
        End Sub

        Friend Event SelectedTabChanged(newSelected As TabBase, oldSelected As TabBase)
        Private Sub RaiseSelectedTabChanged(newSelected As TabBase, oldSelected As TabBase)
            RaiseEvent SelectedTabChanged(newSelected, oldSelected)
        End Sub

        Private Sub tabFicheros_SelectionChanged(ByVal sender As Object, ByVal e As TabControlSelectionChangedEventArgs) Handles tabControl.SelectionChanged
            ' The only place TabSeleccionado is written.
            SetValue(TabSeleccionadoPropertyKey, e.NewSelectedItem)
        End Sub

        ''' <summary>
        ''' When the selected tab is closing, the next selection comes from the history: forward
        ''' entries in order, then earlier entries newest first, skipping the closing tab and tabs
        ''' no longer open. With [A,B,C,D] at index 2 and C closing, D is tried, then B, then A. If
        ''' none qualifies the tab control's own choice stands.
        ''' </summary>
        Private Sub OnTabClosed(sender As Object, e As TabControlTabRemovingEventArgs) Handles tabControl.TabRemoving
            If TabSeleccionado Is e.Item Then
                Dim tabsOrdenada As IEnumerable(Of NavegationReference) = ListaNavegacion.Skip(IndiceNavegacion + 1).Concat(ListaNavegacion.Take(IndiceNavegacion).Reverse)
                For Each tab As TabBase In tabsOrdenada.Select(Function(nav) nav.Tab).ToList
                    If tab IsNot e.Item AndAlso Tabs.Contains(tab) Then
                        SelectTab(tab)
                        Exit For
                    End If
                Next

            End If
        End Sub

        Private Sub CodeView_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles Me.KeyDown
            ' Ctrl+F4 closes the selected tab through Cerrar and marks the key handled so it goes
            ' no further.
            If Device.IsControlKeyDown AndAlso e.Key = Input.Key.F4 AndAlso TabSeleccionado IsNot Nothing Then
                TabSeleccionado.Cerrar()
                e.Handled = True
            End If
        End Sub
    End Class
End Namespace
