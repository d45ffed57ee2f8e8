' Presents a NodeApiCategory's name for binding. Reading takes the node's text through its
' DorsaVel.Nodo type, and writing goes through SetCategoryName before raising PropertyChanged.
Imports System.ComponentModel
Imports ValmeZo.Model
Imports ValmeZo.Language

Namespace Sydadex.Etl.View

    Public Class NodeApiCategoryViewModel
        Inherits NotifyPropertyChanged


        Private _Node As NodeApiCategory

        Public Property Name As String
            Get
                Return CType(Node, DorsaVel.Nodo).Texto
            End Get
            Set(value As String)
                Node.SetCategoryName(value)
                RaisePropertyChanged(NameOf(Name))
            End Set
        End Property
        Public ReadOnly Property Node As NodeApiCategory
            Get
                Return _Node
            End Get
        End Property

        ''' <summary>
        ''' The node is fixed at construction, and both Name accessors depend on it being set.
        ''' </summary>
        Public Sub New(node As NodeApiCategory)
            _Node = node
        End Sub
    End Class


End Namespace
