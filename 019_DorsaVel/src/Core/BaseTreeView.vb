''' <summary>
''' A tree of one root node, Nodo.
''' </summary>
Public Class BaseTreeView
    Inherits TreeViewExtendido

    ''' <summary>
    ''' Every new Nodo is handed to NodoPadre, the tree's root; setting Nodo to Nothing passes
    ''' Nothing too, since e.NewValue goes through unchanged.
    ''' </summary>
    Public Shared ReadOnly NodoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Nodo), GetType(Global.DorsaVel.Nodo), GetType(BaseTreeView),
        New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, BaseTreeView).NodoPadre = e.NewValue))

    Public Property Nodo As Global.DorsaVel.Nodo
        Get
            Return GetValue(NodoProperty)
        End Get
        Set(value As Global.DorsaVel.Nodo)
            SetValue(NodoProperty, value)
        End Set
    End Property

End Class
