' A list control for ISource items in which "new" opens a popup menu rather than running a single
' action. The constructor builds two creation commands, one for a named data source and one for a
' catalog definition. It uses them both as ListViewCommands and as the entries of a DevExpress
' popup. OnApplyTemplate then wires the template's PART_BtnNew button to open that popup below
' itself. Created sources are added directly through AddItem, so CreateNewItem returns Nothing.
' Editing applies only to IDataSource items: it reopens PanelDataSource with the item as its
' default value.
Imports DevExpress.Xpf.Editors

Namespace Sydadex.Etl.View
''' <summary>
''' Control que implementa el Listview para orígenes de datos
''' </summary>
Public Class ListViewSources
  Inherits Wpf.Controls.ListViewBase(Of ISource)

  ''' <summary>
  ''' The key looked up in SourceTemplate.xaml for the item template; if the dictionary has no such
  ''' key, the lookup yields Nothing and items get no template.
  ''' </summary>
  Public Const SourceDataTemplateKey = "Source"

  Shared Sub New()
    OverrideTemplate(GetType(ListViewSources))

    Dim rd = New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/SourceTemplate.xaml", UriKind.Absolute)}
    ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewSources), New FrameworkPropertyMetadata(rd(SourceDataTemplateKey)))
  End Sub

  Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(ListViewSources))
  Public Property Project As Proyecto
    Get
      Return GetValue(ProjectProperty)
    End Get
    Set(value As Proyecto)
      SetValue(ProjectProperty, value)
    End Set
  End Property



  Public Overrides ReadOnly Property Caption As String
    Get
      Return Nothing
    End Get
  End Property

  Private PopupNew As DevExpress.Xpf.Bars.PopupMenu

  ''' <summary>
  ''' The lambda reads PopupNew only when it runs, and the instance constructor creates the menu, so
  ''' the command works once construction has finished.
  ''' </summary>
  Private ReadOnly OpenPopupCommand As New Wpf.Comando(Sub()
                                                         PopupNew.IsOpen = True
                                                       End Sub)

  Sub New()

    ' One array feeds both ListViewCommands and the popup, so the two always offer the same
    ' creation entries.
    Dim cbase() As Wpf.Comando = {NewConnectionCommand, NewCatalogCommand}
    ListViewCommands = cbase
    ItemCommands = {EditConnectionCommand, DeleteCommand}
    PopupNew = Wpf.DXFunctions.CrearPopUpMenu(cbase)
    PopupNew.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
  End Sub


  Public Overrides Sub OnApplyTemplate()
    MyBase.OnApplyTemplate()
    ' If the template has no PART_BtnNew, nothing is wired and the popup cannot be opened from a
    ' button.
    Dim btn = FindTemplateElement(Of System.Windows.Controls.Button)("PART_BtnNew")
    If btn IsNot Nothing Then
      btn.Command = OpenPopupCommand
      DevExpress.Xpf.Bars.BarManager.SetDXContextMenuPlacement(btn, System.Windows.Controls.Primitives.PlacementMode.Bottom)
      DevExpress.Xpf.Bars.BarManager.SetDXContextMenu(btn, PopupNew)
    End If
  End Sub

  Public ReadOnly Property NewConnectionCommand As New Wpf.Comando(Literals.NewConnection, Sub() NewConnection())
  ''' <summary>
  ''' The predicate limits this command to IDataSource items. It forwards to EditCommand, so the
  ''' change goes through the base edit path and EditItem below.
  ''' </summary>
  Public ReadOnly Property EditConnectionCommand As New Wpf.Comando(Literals.Edit, Sub(source As ISource) EditCommand.Execute(source), Function(source) TypeOf source Is IDataSource) With {.BindVisibility = True}
  Public ReadOnly Property NewCatalogCommand As New Wpf.Comando(Literals.NewCatalog, Sub() NewCatalog())

  Private Sub NewConnection()
    Dim ds = Wpf.Paneles.PanelDataSource.Select(New Wpf.Paneles.PanelDataSourceOptions With {
                                                 .ShowAdditionalFunctions = True,
                                                 .IsNamedDataSource = True
                                              })
    ' Nothing from the panel means no selection, and in that case no item is added.
    If ds IsNot Nothing Then AddItem(ds)
  End Sub

  Private Sub NewCatalog()
    Dim cd As Common.CatalogDefinition = Wpf.Reports.PanelSeleccionCatalogo.SelectCatalogDefinition
    If cd IsNot Nothing Then AddItem(cd)
  End Sub

  ''' <summary>
  ''' Returns Nothing because creation runs through NewConnection and NewCatalog, which call AddItem
  ''' themselves.
  ''' </summary>
  Protected Overrides Function CreateNewItem() As ISource
    Return Nothing
  End Function

  Protected Overrides Function EditItem(item As ISource) As ISource
    If TypeOf item Is IDataSource Then
      ' The options match NewConnection's, plus DefaultValue, so the panel opens prefilled with
      ' the current source; any other ISource falls through to Nothing.
      Return Wpf.Paneles.PanelDataSource.Select(New Wpf.Paneles.PanelDataSourceOptions With {.DefaultValue = DirectCast(item, IDataSource), .ShowAdditionalFunctions = True, .IsNamedDataSource = True})
    End If
    Return Nothing
  End Function

  Public Overrides Sub Delete(item As ISource)
    If item IsNot Nothing AndAlso Common.UserInteraction.Question(String.Format(Literals.AskDeleteParameterBetweenQuotes, item.Name)) Then
      Items.Remove(item)
    End If
  End Sub
End Class
End Namespace
