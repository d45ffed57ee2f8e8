' Edits the settings of an existing Proyecto in a dialog opened only through ShowDialog. The
' constructor copies the project's ETL options, Norteren id and token, and its declaration and
' catalog locations into editable properties and observable collections. On acceptance,
' GuardarCambios checks the options, runs the base save, then writes a new EtlConfig and catalog
' definitions back to the project and calls ForgetCatalogs. ShowDialog saves the project only when
' the dialog is accepted. The Norteren commands validate the token and let the user pick a project
' code from the current web token's home data.
Imports Sydadex.API.Norteren
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Imports ValmeZo.Language
Imports DorsaVel.Paneles
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Linq
Imports System.Windows

Namespace Sydadex.Etl.View
  Partial Public Class PanelProyecto
        Inherits PanelBase

    Friend WithEvents RibbonTabInicio As DevExpress.Xpf.Ribbon.RibbonPage

    Public ReadOnly Property Project As Proyecto

    Public ReadOnly Property FilesDirectory As DirectoryInfo
      Get
        Return Project.Carpeta
      End Get
    End Property

    Public Property SelectedView As VistasPanelProyecto
    <ModelProperty>
    Public Property MaxRows As Integer
    <ModelProperty>
    Public Property AllowSaveWithErrors As Boolean
    <ModelProperty>
    Public Property JobsFolderPath As String
    ''' <summary>
    ''' These two are not ModelProperty values; the constructor reads them from EtlConfig.Norteren
    ''' and GuardarCambios writes them back.
    ''' </summary>
    Public Property NorterenId As String
    Public Property NorterenToken As String
    <ModelProperty>
    Public Property IsProceduresViewVisible As Boolean
    <ModelProperty>
    Public Property IsSourceViewVisible As Boolean
    <ModelProperty>
    Public Property IsOthersViewVisible As Boolean
    <ModelProperty>
    Public Property IsJobViewVisible As Boolean

    Public Property DeclarationsLocations As ObservableCollection(Of DeclarationViewModel)
    Public Property CatalogsLocations As ObservableCollection(Of Wpf.CatalogLocationViewModel)

    Public ReadOnly Property EtlOptions As IEtlOptions
    Public ReadOnly Property InheritedEngineContext As EngineContext

    Private _ValidateNorterenTokenCommand As New Comando(AddressOf ValidateNorterenToken)
    Public ReadOnly Property ValidateNorterenTokenCommand As Comando
      Get
        Return _ValidateNorterenTokenCommand
      End Get
    End Property
    Private Sub ValidateNorterenToken()
      ' Shows whatever ValidateProjectToken returns for the current token in a message box.
      UserInteraction.Box(NorterenClient.ValidateProjectToken(NorterenToken))
    End Sub
    ''' <summary>
    ''' The second lambda is the can-execute check, so the command is disabled while NorterenId is
    ''' empty.
    ''' </summary>
    Private _ChangeNorterenIdCommand As New Comando(AddressOf ChangeNorterenId, Function() Not NorterenId.IsNullOrEmpty)
    Public ReadOnly Property ChangeNorterenIdCommand As Comando
      Get
        Return _ChangeNorterenIdCommand
      End Get
    End Property
    Private Sub ChangeNorterenId()
      Dim wt As Common.WebToken = Common.WebToken.Current
      ' The choices come from the home data of the current web token.
      Dim Objs As IEnumerable(Of ProjectWithLastsEvents) = wt.NorterenHomeData.Projects
      Dim p As NorterenProject = Nothing
      If Not NorterenId.IsNullOrEmpty Then
        ' Matches on either Code or NorterenId, so a stored value of either kind preselects its
        ' project. The picker always writes back Code.
        p = Objs.FirstOrDefault(Function(po) po.Code = NorterenId OrElse po.NorterenId = NorterenId)
      End If
      ' Single-item picker without a filter, listing projects by Code; p is Nothing when nothing
      ' matched, leaving no preselection.
      Dim panresult = PanelSeleccionObjeto.SelectSingle(New PanelSeleccionObjetoOptions(Of NorterenProject)(Objs) With {
                  .SelectedItem = p,
                  .ShowFilter = False,
                  .DisplayTextPath = "Code",
                  .ImagePath = "/Resources/img/16x16/norteren.png"
    }
                  )
      ' On cancel, NorterenId keeps its previous value.
      If panresult.IsAccepted Then
        NorterenId = panresult.Value.Code
      End If
    End Sub

    ''' <summary>
    ''' Private; open the panel through ShowDialog. The ModelProperty values are read from the project and
    ''' written back by GuardarCambios, the other settings come from its EtlConfig and catalog definitions.
    ''' </summary>
    Private Sub New(proyecto As Proyecto)
      MyBase.New(Literals.Properties)
      InitializeComponent()
      _Project = proyecto
      ' Falls back to a new EtlOptions when the project has no EtlConfig or no options in it.
      _EtlOptions = If(proyecto.EtlConfig?.EtlOptions, New EtlOptions)
      ' The engine context is created once, at construction, and exposed read-only.
      _InheritedEngineContext = proyecto.CreateEngineContext
      NorterenId = proyecto.EtlConfig?.Norteren?.NorterenId
      NorterenToken = proyecto.EtlConfig?.Norteren?.NorterenToken
      ' EmptyIfNull makes a null location list become an empty collection, so the later Select in
      ' GuardarCambios still works.
      DeclarationsLocations = New ObservableCollection(Of DeclarationViewModel)(proyecto.DeclarationLocations.EmptyIfNull.Select(Function(path) New DeclarationViewModel(path, proyecto)))
      CatalogsLocations = New ObservableCollection(Of Wpf.CatalogLocationViewModel)(proyecto.CatalogsDefinitions.EmptyIfNull.Select(Function(c) New Wpf.CatalogLocationViewModel(c)))
      EstablecerViewModel(proyecto)
    End Sub

    ''' <summary>
    ''' TrySave runs only after acceptance; in that case resultado is True, so the method returns
    ''' True.
    ''' </summary>
    Public Shared Function ShowDialog(Proyecto As Proyecto) As Boolean
      Dim panel As New PanelProyecto(Proyecto)
      Dim resultado = VentanaBase.MostrarVentana(panel)
      If resultado Then
        Proyecto.TrySave
        Return resultado
      Else
        Return False
      End If
    End Function

    Public Overrides Function GuardarCambios() As Boolean
      ' The options check runs before the base save. Any style other than Ok shows the message and
      ' blocks saving.
      Dim efa = EtlOptions.CheckFields
      If efa.Style <> MessageStyle.Ok Then
        UserInteraction.Box(efa)
        Return False
      End If
      If MyBase.GuardarCambios Then
        Try
          ' A new EtlConfig is built from the panel's values instead of editing the existing one.
          Project.EtlConfig = New Common.EtlConfig With {
  .EtlOptions = Me.EtlOptions,
  .Norteren = New EtlProjectNorterenConfig() With {.NorterenId = Me.NorterenId, .NorterenToken = Me.NorterenToken},
  .DeclarationLocations = Me.DeclarationsLocations.Select(Function(vm) vm.RelativePath).ToList.NullIfEmpty
}
          ' NullIfEmpty stores Nothing instead of an empty list when no catalog locations remain;
          ' the declaration locations use the same rule.
          Dim catdefs = Me.CatalogsLocations.Select(Function(vm) vm.CatalogDefinition).ToList.NullIfEmpty
          Project.CatalogsDefinitions = catdefs
          ' Called after the new catalog definitions are assigned.
          Project.ForgetCatalogs
        Catch ex As Exception
          UserInteraction.Box(ex)
        End Try
        Return True
      Else
        Return False
      End If
    End Function

  End Class
End Namespace
