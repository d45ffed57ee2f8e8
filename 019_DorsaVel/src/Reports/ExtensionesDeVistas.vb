Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.Windows.Data
Imports System.Windows.Media
Imports ValmeZo

''' <summary>
''' Tree and binding helpers of the views (BellaLin's panels, sheets and window content) and the
''' drag of several nodes at once.
''' </summary>
Public Module ExtensionesDeVistas

    ''' <summary>The data format under which a multiple drag carries its list of objects.</summary>
    Public Const MultiDragFormat As String = "DorsaVel.MultiDrag"

    ''' <summary>Makes every binding of the element and of its logical descendants read its source now.</summary>
    <Extension>
    Public Sub ForceEvaluateBindings(element As DependencyObject)
        If element Is Nothing Then Return
        Dim values = element.GetLocalValueEnumerator()
        While values.MoveNext()
            BindingOperations.GetBindingExpressionBase(element, values.Current.Property)?.UpdateTarget()
        End While
        For Each child In LogicalTreeHelper.GetChildren(element).OfType(Of DependencyObject)()
            ForceEvaluateBindings(child)
        Next
    End Sub

    ''' <summary>The visual children of the element (all its visual descendants when recursive).</summary>
    <Extension>
    Public Iterator Function VisualChildren(element As DependencyObject, recursive As Boolean) As IEnumerable(Of DependencyObject)
        For i = 0 To VisualTreeHelper.GetChildrenCount(element) - 1
            Dim c = VisualTreeHelper.GetChild(element, i)
            Yield c
            If recursive Then
                For Each d In c.VisualChildren(True)
                    Yield d
                Next
            End If
        Next
    End Function

    <Extension>
    Public Function VisualTreeAncestor(Of T As Class)(element As DependencyObject) As T
        Dim p = If(element Is Nothing, Nothing, VisualTreeHelper.GetParent(element))
        While p IsNot Nothing AndAlso TypeOf p IsNot T
            p = VisualTreeHelper.GetParent(p)
        End While
        Return TryCast(p, T)
    End Function

    <Extension>
    Public Function LogicalTreeAncestor(Of T As Class)(element As DependencyObject) As T
        Dim p = If(element Is Nothing, Nothing, LogicalTreeHelper.GetParent(element))
        While p IsNot Nothing AndAlso TypeOf p IsNot T
            p = LogicalTreeHelper.GetParent(p)
        End While
        Return TryCast(p, T)
    End Function

    <Extension>
    Public Function IsMultiDrag(e As DragEventArgs) As Boolean
        Return e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(MultiDragFormat)
    End Function

    <Extension>
    Public Function MultiDragValues(Of T)(e As DragEventArgs) As IEnumerable(Of T)
        Return If(TryCast(e.Data?.GetData(MultiDragFormat), IEnumerable), Array.Empty(Of Object)()).OfType(Of T)()
    End Function

End Module

''' <summary>
''' Drags several objects at once (the selected nodes of a tree).
''' </summary>
Partial Public Class DragDropHelper

    ''' <summary>
    ''' Drags several objects: their texts (one a line) in the format, the main object under the
    ''' name of the type, and the list under <see cref="MultiDragFormat"/>.
    ''' </summary>
    Public Sub DoMultiDragDrop(format As String, texts As IEnumerable(Of String), type As Type, obj As Object, objs As IEnumerable)
        Dim data As New DataObject(format, String.Join(Environment.NewLine, texts.EmptyIfNull()))
        data.SetData(type.FullName, obj)
        data.SetData(MultiDragFormat, objs.Cast(Of Object)().ToList())
        DoDragDrop(data, obj)
    End Sub

End Class

''' <summary>
''' Removal of a node and of its item from the model of the container node above it; a container
''' that follows item operations is told before and after.
''' </summary>
Public Module ExtensionesDeNodeReorganizable

    <Extension>
    Public Sub RemoveFromParent(Of T)(node As INodeReorganizable(Of T))
        RemoveNodeFromParent(Of T)(node)
    End Sub

    ''' <summary>The same, with the item type given: node.RemoveFromParent(Of T)().</summary>
    <Extension>
    Public Sub RemoveFromParent(Of T)(node As Object)
        RemoveNodeFromParent(Of T)(TryCast(node, INodeReorganizable(Of T)))
    End Sub

    Private Sub RemoveNodeFromParent(Of T)(node As INodeReorganizable(Of T))
        Dim n = TryCast(node, Nodo)
        If n Is Nothing Then Return
        Dim container = n.NodoPadre
        While container IsNot Nothing AndAlso TypeOf container IsNot INodeContainer(Of T)
            container = container.NodoPadre
        End While
        Dim operations = TryCast(container, INodeContainerOnItemOperations(Of T))
        operations?.OnItemOperationStarted()
        TryCast(container, INodeContainer(Of T))?.RemoveItemFromModel(node.Item)
        n.RemoveNode()
        operations?.OnItemOperationCompleted()
    End Sub

End Module

''' <summary>
''' The icon of a business item: the image of its nature.
''' </summary>
Public Module ExtensionesDeBusinessItem

    <Extension>
    Public Function Icono(bi As ICommonBusinessItem) As ImageSource
        If bi Is Nothing Then Return Nothing
        Dim img = GetType(ObjectNature).GetField(bi.ObjectNature.ToString())?.GetCustomAttributes(GetType(ImageAttribute), False).OfType(Of ImageAttribute).FirstOrDefault()?.Image16
        Return If(img.HasValue, img.Value.ToImageSource(), Nothing)
    End Function

End Module

''' <summary>
''' The large image of a panel type (the panel type buttons show it): the 32 pixel image of its chart
''' subtype; a panel type that is no chart subtype has none.
''' </summary>
Public Module ExtensionesDePanelTypeImage

    <Extension>
    Public Function Image(panelType As PanelType) As ImageSource
        Dim subtype = panelType.ToChartSerieSubtype
        If subtype.PanelType <> panelType Then Return Nothing
        Dim img = GetType(ChartSerieSubtype).GetField(subtype.ToString())?.GetCustomAttributes(GetType(ImageAttribute), False).OfType(Of ImageAttribute).FirstOrDefault()?.Image32
        Return If(img.HasValue, img.Value.ToImageSource(), Nothing)
    End Function

End Module

''' <summary>
''' A <see cref="ViewModelClon(Of T)"/> that writes each change of a model property to the model at
''' once (the sheet view edits its sheet this way).
''' </summary>
Public Class TwoWayViewModelClon(Of T)
    Inherits ViewModelClon(Of T)

    Public Sub New(model As T, view As Object)
        MyBase.New(model, view)
    End Sub

    Protected Overrides Sub OnMemberChanged(p As PropertyInfo)
        MyBase.OnMemberChanged(p)
        If p.GetCustomAttribute(Of ModelProperty)() IsNot Nothing Then SaveModel()
    End Sub

End Class
