Namespace Paneles

    ''' <summary>
    ''' The tree a node is chosen from (its root node), the title of the dialog, and the condition a
    ''' chosen node must meet.
    ''' </summary>
    Public Class PanelSeleccionNodoOptions(Of T As Nodo)

        Public Sub New(rootNode As Nodo)
            Me.RootNode = rootNode
        End Sub

        Public ReadOnly Property RootNode As Nodo
        Public Property Title As String
        ''' <summary>
        ''' Nothing accepts every node of type T.
        ''' </summary>
        Public Property SelectionValidator As Func(Of Nodo, Boolean)

    End Class

    ''' <summary>
    ''' Chooses a node of a tree: the dialog accepts only a node of the asked type that the validator
    ''' takes.
    ''' </summary>
    Public Class PanelSeleccionNodo
        Inherits PanelBase

        Private ReadOnly Tree As New TreeViewExtendido
        Private ReadOnly IsValid As Func(Of Nodo, Boolean)

        Private Sub New(rootNode As Nodo, title As String, isValid As Func(Of Nodo, Boolean))
            MyBase.New(title)
            Me.IsValid = isValid
            Tree.NodoPadre = rootNode
            rootNode.IsExpanded = True
            Items.Add(Tree)
            StartSize = New Size(400, 500)
            AcceptIconVisible = False
            BtnAceptarSoloCierra = False
        End Sub

        Private ReadOnly Property SelectedNode As Nodo
            Get
                Return TryCast(Tree.SelectedItem, Nodo)
            End Get
        End Property

        Public Overrides Function GuardarCambios() As Boolean
            Return SelectedNode IsNot Nothing AndAlso IsValid(SelectedNode)
        End Function

        ''' <summary>
        ''' The chosen node, or Nothing when the dialog was cancelled.
        ''' </summary>
        Public Shared Function SelectSingleNode(Of T As Nodo)(options As PanelSeleccionNodoOptions(Of T)) As T
            Dim validator = options.SelectionValidator
            Dim p As New PanelSeleccionNodo(options.RootNode, options.Title,
                                            Function(n) TypeOf n Is T AndAlso (validator Is Nothing OrElse validator(n)))
            If VentanaBase.MostrarVentana(p) Then Return DirectCast(p.SelectedNode, T)
            Return Nothing
        End Function

    End Class

End Namespace
