' Builds a tree of cube items that mirrors a business item hierarchy, recursing into child items.
' A business item marked as a folder gets no expression, and IsFolder treats a missing expression
' as a folder. Names are automatic by default, derived from the expression, except on folders.
' AllItems flattens the tree depth-first, each parent before its children.
Imports Sydadex.Sql

<SDL("CUBE ITEM")>
Public Class CubeItem
    Implements ICubeItem

    Public Sub New()
    End Sub

    Public Sub New(businessItem As ICommonBusinessItem)
        ' Folders are left without an expression, so IsFolder reports True for them and
        ' AutomaticName reads False.
        If Not CType(businessItem, Sql.IBusinessItem).EsCarpeta Then Me.Expression = CType(businessItem, Sql.IBusinessItem).NameWithGuid.ToExpression(businessItem.Catalog)
        Me.Name = businessItem.Name
        Me.AutomaticName = True
        If Not businessItem.Items.IsNullOrEmpty Then
            Me.Subitems = New List(Of ICubeItem)
            For Each subitem As Sql.IBusinessItem In businessItem.Items
                Me.Subitems.Add(New CubeItem(CType(subitem, ICommonBusinessItem)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each new instance draws a fresh value from Maths.CreateGuid(8) when it is constructed.
    ''' </summary>
    Public Property Guid As String = Sydadex.Sql.Maths.CreateGuid(8) Implements ICubeItem.Guid

    Public Property AutomaticName As Boolean Implements ICubeItem.AutomaticName
        Get
            If Me.IsFolder Then
                Return False
            Else
                Return _AutomaticName
            End If
        End Get
        Set(value As Boolean)
            _AutomaticName = value
        End Set
    End Property

    Public Property Expression As Sql.IExpression Implements ICubeItem.Expression

    Public Property Name As String Implements ICubeItem.Name
        Get
            ' AutomaticName is False for folders, so Expression is not Nothing when this branch
            ' runs.
            If AutomaticName Then
                Return Expression.AutomaticNameForCubeItem
            Else
                Return _Name
            End If
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property Subitems As List(Of ICubeItem) Implements ICubeItem.Subitems

    Public Function IsMeasure() As Boolean
        Return Me.Expression IsNot Nothing AndAlso Me.Expression.IsMeasure
    End Function

    Private _Name As String
    Private _AutomaticName As Boolean = True

    Public Iterator Function AllItems() As IEnumerable(Of CubeItem)
        Yield Me
        If Me.Subitems IsNot Nothing Then
            For Each subitem In Me.Subitems
                ' Every subitem must be a CubeItem, or this cast fails.
                For Each cubeSubItem In CType(subitem, CubeItem).AllItems
                    Yield cubeSubItem
                Next
            Next
        End If
    End Function
End Class
