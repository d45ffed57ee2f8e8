' Edits an export job in a dialog: name, description, source, a database target and a tree of
' queries. The constructor loads the job's schema target into a DatabaseTarget and works on the
' source returned by CronoClone, not on job.Source itself. Target changes go through
' PanelExportTarget and are applied only when that dialog is accepted. GuardarCambios writes the
' target back to the job as its schema name before the base save runs.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles
    Partial Public Class PanelExportJob
        Inherits PanelBase
        Property SelectedView As PanelExportJobViews

        <ModelProperty>
        Property Name As String
        <ModelProperty>
        Property Description As String
        <ModelProperty>
        Property Source As ExportSource
        Property Target As DatabaseTarget
        Property Catalogs As ObservableCollection(Of ICatalogDefinition)
        ReadOnly Property ExistTarget As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property

        Private ReadOnly Job As ExportJobAction

        Private Sub New(job As ExportJobAction, catalogs As IEnumerable(Of ICatalogDefinition))
            MyBase.New(ValmeZo.Language.Literals.Export)
            InitializeComponent()
            StartSize = New Size(600, 350)
            EstablecerViewModel(job, False)
            Me.Job = job
            ' The job keeps its target as the schema name (SchemaTarget); the panel edits it as a DatabaseTarget.
            Target = If(job.SchemaTarget Is Nothing, Nothing, New DatabaseTarget With {.SchemaTarget = job.SchemaTarget})
            ' A job with no source gets a fresh ExportSource, so Source is never Nothing for the
            ' tree built below.
            Source = If(job.Source Is Nothing, New ExportSource(), job.Source.CronoClone)
            ' The catalogs are the caller's (the project's), listed for the queries.
            Catalogs = New ObservableCollection(Of ICatalogDefinition)(EmptyIfNull(catalogs))
            ' The queries tree: the root node is the source, so NewQuery finds a container with nothing selected.
            TreeViewQueries.NodoPadre = New NodeExportSource(Source)
            AcceptIconVisible = True
        End Sub

        ReadOnly Property CreateTargetCommand As New Comando(AddressOf CreateTarget)

        ''' <summary>
        ''' The target type arrives as the command parameter; Target is replaced only on accept, so
        ''' a cancel keeps the previous target.
        ''' </summary>
        Private Sub CreateTarget(targetType As Type)
            Dim res = PanelExportTarget.Show(targetType)
            If res.IsAccepted Then
                Target = res.Value
            End If
        End Sub

        ReadOnly Property EditTargetCommand As New Comando(AddressOf EditTarget)

        Private Sub EditTarget()
            Dim res = PanelExportTarget.Show(Target)
            If res.IsAccepted Then
                Target = res.Value
            End If
        End Sub

        ReadOnly Property NewQueryCommand As New Comando(AddressOf NewQuery)

        ''' <summary>
        ''' The query goes into the nearest container: a selected group takes it directly, a
        ''' selected query passes it to its parent, and with nothing selected the root source node
        ''' takes it. For example, with a query under group G selected, G's NewQueryCommand runs.
        ''' </summary>
        Private Sub NewQuery()
            If TreeViewQueries.SelectedItem IsNot Nothing AndAlso TypeOf TreeViewQueries.SelectedItem Is NodeExportQueryGroup Then
                Dim group = CType(TreeViewQueries.SelectedItem, NodeExportQueryGroup)
                group.NewQueryCommand.Execute()
            ElseIf TypeOf TreeViewQueries.SelectedItem Is NodeExportQuery Then
                Dim query = CType(TreeViewQueries.SelectedItem, NodeExportQuery)
                ' Precondition: a query's parent node is a query container, or this cast fails.
                Dim group = CType(query.NodoPadre, NodeExportQueryContainerBase)
                group.NewQueryCommand.Execute()
            ElseIf TypeOf TreeViewQueries.NodoPadre Is NodeExportQueryContainerBase Then
                Dim nodo = CType(TreeViewQueries.NodoPadre, NodeExportQueryContainerBase)
                nodo.NewQueryCommand.Execute()
            End If
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' Must run before the base save so the job holds the edited schema; with no target the
            ' job's SchemaTarget becomes Nothing.
            Job.SchemaTarget = Target?.SchemaTarget
            Return MyBase.GuardarCambios()
        End Function

        Public Shared Function Show(job As ExportJobAction) As Boolean
            ' Opens the dialog with Nothing as the catalogs list.
            Return Show(job, Nothing)
        End Function

        Public Shared Function Show(job As ExportJobAction, catalogs As IEnumerable(Of ICatalogDefinition)) As Boolean
            Return ExtensionesDePanelBase.ShowDialog(New PanelExportJob(job, catalogs))
        End Function
    End Class
End Namespace
