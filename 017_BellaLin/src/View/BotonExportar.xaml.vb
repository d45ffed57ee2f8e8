' An export submenu for bars that prints or exports a target element as PDF, RTF, CSV, HTML, XLSX,
' PNG, XPS or an Excel workbook. The target element and document name live in two private fields
' that every command reads when it runs. These fields are filled from the item's own dependency
' properties when those change, and from a link's properties when the pointer enters that link.
' The link's values take priority, and the item's values fill in where the link has none. The
' static constructor registers custom link, link-control and strategy factories so each link gets
' the mouse-enter strategy.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel
Imports DevExpress.Xpf.Bars
Imports System.Windows
Imports System.Windows.Input

Namespace BellaLin.View

Public Class BotonExportar
	Inherits BarSubItem

	Public Shared ReadOnly ElementProperty As DependencyProperty =
		DependencyProperty.Register("Element", GetType(FrameworkElement), GetType(BotonExportar),
		  New FrameworkPropertyMetadata(AddressOf OnElementChanged))

	Public Property Element As FrameworkElement
		Get
			Return GetValue(ElementProperty)
		End Get
		Set(value As FrameworkElement)
			SetValue(ElementProperty, value)
		End Set
	End Property

	''' <summary>
	''' Copies the new element into the working field and re-evaluates the Excel command, whose
	''' availability depends on the element being a ReportDisposition.
	''' </summary>
	Private Shared Sub OnElementChanged(be As BotonExportar, e As DependencyPropertyChangedEventArgs)
		be.ActualElement = CType(e.NewValue, FrameworkElement)
		be.ExportDocumentExcelCommand.RaiseCanExecuteChanged()
	End Sub


	Public Shared ReadOnly DefaultDocumentNameProperty As DependencyProperty =
		DependencyProperty.Register("DefaultDocumentName", GetType(String), GetType(BotonExportar),
		  New FrameworkPropertyMetadata(AddressOf OnDefaultDocumentNameChanged))

	Public Property DefaultDocumentName As String
		Get
			Return GetValue(DefaultDocumentNameProperty)
		End Get
		Set(value As String)
			SetValue(DefaultDocumentNameProperty, value)
		End Set
	End Property

	''' <summary>
	''' Copies the new name into the working field that every export reads.
	''' </summary>
	Private Shared Sub OnDefaultDocumentNameChanged(be As BotonExportar, e As DependencyPropertyChangedEventArgs)
		be.ActualDocumentName = CType(e.NewValue, String)
		be.ExportHTMLImprovedCommand.RaiseCanExecuteChanged()
	End Sub


	''' <summary>
	''' Runs once per type and registers factories so that links, link controls and strategies
	''' created for this item are the custom subclasses defined below.
	''' </summary>
	Shared Sub New()
		BarItemLinkCreator.Default.RegisterObject(GetType(BotonExportar), GetType(BotonExportarLink),
			Function(x) New BotonExportarLink())
		BarItemLinkControlCreator.Default.RegisterObject(GetType(BotonExportarLink), GetType(BotonExportarLinkControl),
			Function(x) New BotonExportarLinkControl())
		BarItemLinkControlStrategyCreator.Default.RegisterObject(GetType(BotonExportarLink), GetType(BotonExportarLinkControlStrategy),
			Function(linkControl) New BotonExportarLinkControlStrategy(linkControl))
	End Sub

	Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Each command reads ActualElement and ActualDocumentName only when it runs, so it uses
	''' whichever values were set last, by a property change or a mouse enter.
	''' </summary>
	Public Property ImprimirCommand As New Comando(Sub() Exportacion.Imprimir(ActualElement, ActualDocumentName))
	Public Property ExportPDFCommand As New Comando(Sub() Export(ExportTypes.Pdf))
	Public Property ExportRTFCommand As New Comando(Sub() Export(ExportTypes.RichText))
	Public Property ExportCSVCommand As New Comando(Sub() Export(ExportTypes.Csv))
	Public Property ExportHTMLCommand As New Comando(Sub() Export(ExportTypes.Html))
	''' <summary>
	''' Available only when the element sits inside a PanelView that has a panel.
	''' </summary>
	Public Property ExportHTMLImprovedCommand As New Comando(AddressOf ExportHtmlImproved, Function() LinkedPanel IsNot Nothing)
	Public Property ExportXLSXCommand As New Comando(Sub() Export(ExportTypes.Xlsx))
	Public Property ExportImagenCommand As New Comando(Sub() Export(ExportTypes.Png))
	Public Property ExportXPSCommand As New Comando(Sub() Export(ExportTypes.Xps))
	Public Property ExportDocumentExcelCommand As New Comando(AddressOf ExportDocumentExcel, Function() ActualElement IsNot Nothing AndAlso TypeOf ActualElement Is ReportDisposition)


	''' <summary>
	''' Passes the current element, name, format and True to Exportacion.Exportar, then hands the
	''' result to ExportRegister.
	''' </summary>
	Private Sub Export(type As ExportTypes)
		ExportRegister.RegisterExport(
			Exportacion.Exportar(ActualElement, type, ActualDocumentName, True)
		)

	End Sub

	''' <summary>
	''' Precondition: LinkedPanel must return a panel, which is what this command's can-execute
	''' function tests. It renders the panel through the catalog's markdown engine, writes the
	''' result as XML text to a temporary .html file, makes the file read-only, opens it and
	''' registers it.
	''' </summary>
	Private Sub ExportHtmlImproved()
		Dim panel = LinkedPanel()

		Dim catalog = panel.Catalogo
		Dim engine = catalog.MarkdownEngineContext
		Dim document = ExtensionesDeLocation.NiceMarkdownTransform(panel.GetDevExpressPanel(New MarkdownOptions, engine))

		Dim file = TempDirectory.GetTempFile(FileExtensions.Html)
		file.WriteText(document.ToXml())
		file.IsReadOnly = True
		file.Start()
		ExportRegister.RegisterExport(file)
	End Sub

	''' <summary>
	''' Does nothing when the element is not a ReportDisposition or its report or dashboard is
	''' Nothing. Otherwise it builds Excel output from the dashboard into a new temporary directory
	''' and makes each created file read-only.
	''' </summary>
	Private Sub ExportDocumentExcel()
		If TypeOf ActualElement Is ReportDisposition Then
			Dim reportDashboard As Dashboard = ActualElement.Cast(Of ReportDisposition)().Report?.Dashboard
			If reportDashboard IsNot Nothing Then
				Dim ctx As New CreateExcelAction With {
					.Document = reportDashboard,
					.OutputDirectory = SydadexDirectories.TempDirectory.CreateTempDirectory()
				}
				ctx.ExecuteDefault()
				ctx.CreatedFiles.ForEach(Sub([file]) [file].IsReadOnly = True)
				' With exactly one created file that file is opened; with zero or several files
				' the output folder is shown in Explorer instead.
				If ctx.CreatedFiles.Count = 1 Then
					ctx.CreatedFiles.Single.Start()
				Else
					ctx.OutputDirectory.OpenInExplorer()
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Working values shared by all commands. They are overwritten both by the item's property
	''' callbacks and by a link's mouse enter, and nothing here resets them.
	''' </summary>
	Private ActualElement As FrameworkElement
	Private ActualDocumentName As String

	''' <summary>
	''' Walks up the visual tree to the nearest PanelView and returns its Panel. It returns Nothing
	''' if there is no element, no such ancestor or no panel.
	''' </summary>
	Private Function LinkedPanel() As DataPanel
		Return ActualElement?.VisualTreeAncestor(Of PanelView)()?.Panel
	End Function

	Public Class BotonExportarLinkControlStrategy
		Inherits BarSubItemLinkControlStrategy

		Sub New(instance As IBarItemLinkControl)
			MyBase.New(instance)

		End Sub

		Public ReadOnly Property BotonExportar As BotonExportar
			Get
				Return Item
			End Get
		End Property

		Public ReadOnly Property LinkExportar As BotonExportarLink
			Get
				Return Link
			End Get
		End Property

		''' <summary>
		''' Link values override the item's, and a Nothing link value falls back to the item. For
		''' example, a link name "Ventas" over an item name "Informe" yields "Ventas", while a link
		''' name of Nothing yields "Informe".
		''' </summary>
		Public Overrides Function OnMouseEnter(args As MouseEventArgs) As Boolean
			BotonExportar.ActualDocumentName = If(LinkExportar.DefaultDocumentName, BotonExportar.DefaultDocumentName)
			BotonExportar.ActualElement = If(LinkExportar.Element, BotonExportar.Element)
			Return MyBase.OnMouseEnter(args)
		End Function

	End Class

End Class

Public Class BotonExportarLinkControl
	Inherits BarSubItemLinkControl
End Class

''' <summary>
''' Holds per-link overrides as plain dependency properties without change callbacks. They are read
''' only when the pointer enters the link.
''' </summary>
Public Class BotonExportarLink
	Inherits BarSubItemLink

	Public Shared ReadOnly ElementProperty As DependencyProperty =
		DependencyProperty.Register("Element", GetType(FrameworkElement), GetType(BotonExportarLink))

	Public Property Element As FrameworkElement
		Get
			Return GetValue(ElementProperty)
		End Get
		Set(value As FrameworkElement)
			SetValue(ElementProperty, value)
		End Set
	End Property

	Public Shared ReadOnly DefaultDocumentNameProperty As DependencyProperty =
		   DependencyProperty.Register("DefaultDocumentName", GetType(String), GetType(BotonExportarLink))

	Public Property DefaultDocumentName As String
		Get
			Return GetValue(DefaultDocumentNameProperty)
		End Get
		Set(value As String)
			SetValue(DefaultDocumentNameProperty, value)
		End Set
	End Property

End Class

End Namespace
