Namespace Paneles

    ''' <summary>A node whose model holds export queries (the job's source, a query group): NewQueryCommand adds one.</summary>
    Public MustInherit Class NodeExportQueryContainerBase
        Inherits NodoCarpeta

        Protected Sub New(container As IContainer(Of IExportQueryBase))
            Me.Container = container
            NewQueryCommand = New Comando(Literals.NewQuery, AddressOf NewQuery)
            ObtenedorHijos = Function() container.Items
            ConstructorNodos = Function(item) If(TypeOf item Is ExportQueryGroup, CType(New NodeExportQueryGroup(DirectCast(item, ExportQueryGroup)), Nodo), New NodeExportQuery(DirectCast(item, ExportQuery)))
            Comandos = {NewQueryCommand}
        End Sub

        Public ReadOnly Property Container As IContainer(Of IExportQueryBase)
        Public ReadOnly Property NewQueryCommand As Comando

        Private Sub NewQuery()
            Dim query As New ExportQuery With {.Name = Literals.NewQuery}
            Container.Items = Container.Items.EmptyIfNull.Concat({query}).ToList
            AddChildNode(query)
        End Sub
    End Class

    ''' <summary>The queries of an export job's source (the root of PanelExportJob's tree).</summary>
    Public Class NodeExportSource
        Inherits NodeExportQueryContainerBase

        Public Sub New(source As ExportSource)
            MyBase.New(source)
            Texto = source?.Name
        End Sub
    End Class

    ''' <summary>A group of export queries.</summary>
    Public Class NodeExportQueryGroup
        Inherits NodeExportQueryContainerBase

        Public Sub New(group As ExportQueryGroup)
            MyBase.New(group)
            Me.Group = group
            Texto = group?.Name
        End Sub

        Public ReadOnly Property Group As ExportQueryGroup
    End Class

    ''' <summary>One export query; selected, it is edited in the panel's query editor.</summary>
    Public Class NodeExportQuery
        Inherits Nodo

        Public Sub New(query As ExportQuery)
            ExportQuery = query
            Texto = query?.Name
            Icono = Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
            ObtenedorHijos = Nothing
        End Sub

        Public ReadOnly Property ExportQuery As ExportQuery
    End Class

End Namespace
