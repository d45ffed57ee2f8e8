' Shows a data source in the parameter tree as a placeholder node. On refresh it queries the
' source's current database info on a background task, then swaps itself for a NodoBaseDatos that
' holds that info. Actualizar and RefreshChildrenAsync share CancelateRefreshDataBase: each
' refresh gets a fresh token source, and a run whose token is no longer the current one drops its
' result. A failed query leaves the node in place with LoadError set, which enables the error
' command.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports System.Threading.Tasks
Imports System.Threading

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' Represent a DatabaseGroup in the ParameterTreeView
    ''' </summary>
    Friend Class NodeDataSource
        Inherits Nodo

#Region "PROPERTIES"

        Public ReadOnly Property Project As Proyecto

        Public ReadOnly Property DataSource As Sql.IDataSource
        Public Property LoadError As Exception

        Public ReadOnly Property IsCurrentConnection As Boolean

        ''' <summary>
        ''' Replaced on every Actualizar call; RefreshChildrenAsync compares its own token with this
        ''' source's token to tell whether it is still the newest refresh.
        ''' </summary>
        Friend CancelateRefreshDataBase As New CancellationTokenSource

#End Region

#Region "COMMANDS"

        Private ReadOnly PropertiesCommand As New Comando(Literals.Properties, Sub() PanelDatabaseProperties.ShowDialog(DataSource))
        Private ReadOnly ManageUsersCommand As New Comando(Literals.ManageUsers, Sub() PanelDatabaseSydadexUsersManagement.ShowDialog(DataSource))
        ''' <summary>
        ''' The predicate ties this command to LoadError, which SetError fills and each new refresh
        ''' clears.
        ''' </summary>
        Private ReadOnly ShowErrorCommand As New Comando(Literals._Error, AddressOf ShowError, Function() LoadError IsNot Nothing) With {
            .BindVisibility = True
        }

#End Region

#Region "CONSTRUCTOR"


        Public Sub New(p As Proyecto, ds As Sql.IDataSource, name As String, isCurrentConnection As Boolean)
            Me._Project = p
            Me._DataSource = ds
            Texto = name
            Icono = Recursos.BitmapImage("/Resources/img/16x16/data.png")
            Comandos = {
                PropertiesCommand,
                ManageUsersCommand,
                ActualizarCommand,
                ShowErrorCommand
            }

            'Pongo depredometro porque si no, siempre intenta actualizarse
            ObtenedorHijos = Function() {}

            Me._IsCurrentConnection = isCurrentConnection
            AutoLeerHijos = isCurrentConnection
        End Sub

#End Region

        Public Overrides Sub Actualizar()
            ' Cancelling the previous source marks any refresh still awaiting its query as
            ' superseded, so its result is discarded when it resumes.
            If Not (CancelateRefreshDataBase.IsCancellationRequested) Then
                CancelateRefreshDataBase.Cancel()
            End If

            CancelateRefreshDataBase = New CancellationTokenSource
            RefreshChildrenAsync(CancelateRefreshDataBase.Token)
        End Sub

        Private Sub ShowError()
            PanelTexto.Show(LoadError.FullStackTrace(), True)
        End Sub

        Private Sub SetError(ex As Exception)
            LoadError = ex
            Icono = Recursos.BitmapImage("/Resources/img/16x16/error.png")
        End Sub

        Private Sub ShowLoadingNode()
            Icono = ImagenesAnimadas.LoadingAnimado
        End Sub

        Private Async Sub RefreshChildrenAsync(token As CancellationToken)
            ' Returns at once if another Actualizar call has already replaced the token source.
            If Not Me.CancelateRefreshDataBase.Token = token Then Return

            Dim died As DbInfo = Nothing
            Dim connectedException As Exception = Nothing

            Me.ShowLoadingNode()
            Me.LoadError = Nothing


            Dim dataSourceOriginal = Me.DataSource

            If dataSourceOriginal IsNot Nothing Then


                ' The query runs off the calling thread; any exception is caught inside the task
                ' and handed back through connectedException instead of surfacing from the Await.
                died = Await Task.Run(Function()
                                          Try
                                              Threading.Thread.Sleep(5000)
                                              Return dataSourceOriginal.GetCurrentDbInfo()
                                          Catch ex As Exception
                                              connectedException = ex
                                              Return Nothing
                                          End Try
                                      End Function)

            End If


            ' Checked again after the Await because Actualizar may have run during the query; a
            ' stale or cancelled run changes neither the tree nor the error state.
            If Me.CancelateRefreshDataBase.Token <> token OrElse token.IsCancellationRequested Then Return

            If connectedException Is Nothing Then

                Dim padre = PadreReal()
                ' If the node was removed from its parent meanwhile, there is no slot to replace,
                ' so the result is dropped.
                If padre Is Nothing OrElse Not padre.Items.Contains(Me) Then
                    Return
                End If

                ' The index is read before RemoveNode so the new node takes the same slot: a data
                ' source at index 2 is replaced by its database node at index 2.
                Dim pos = padre.Items.IndexOf(Me)
                RemoveNode()
                padre.Items.Insert(pos, New NodoBaseDatos(Me.Project, died, Me.DataSource, Texto, IsCurrentConnection))
            Else
                SetError(connectedException)
            End If

        End Sub
    End Class

End Namespace
