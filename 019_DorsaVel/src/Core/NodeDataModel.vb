''' <summary>
''' The tree node of a data model: its name, and its tables as children (made by ConstructorNodos; a
''' <see cref="NodeTableModel"/> each unless the caller sets another).
''' </summary>
Public Class NodeDataModel
    Inherits Nodo

    Public Sub New(model As IDataModel)
        DataModel = model
        Texto = model?.Name
        Icono = Recursos.BitmapImage("/Resources/img/16x16/data.png")
        ObtenedorHijos = Function(n) DataModel?.Tables.EmptyIfNull.Cast(Of Object).ToList
        ConstructorNodos = Function(o) New NodeTableModel(DirectCast(o, ITableModel))
    End Sub

    Public ReadOnly Property DataModel As IDataModel

    Public Overrides Sub Actualizar()
        Texto = DataModel?.Name
        MyBase.Actualizar()
    End Sub

End Class
