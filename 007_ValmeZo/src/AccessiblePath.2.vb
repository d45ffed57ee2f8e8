' Builds a tree of path segments for tree views, where each node keeps its sub-nodes, a link to
' its parent and a flag saying whether any child, or any deeper part under it, is allowed.
' Assigning Items sets the children's parent and recomputes that flag. AddSubParts inserts a split
' path one segment per level, and FullPath rebuilds the slash-joined path by walking up the
' parents.
Imports Sydadex.Sql
<SDL("AccessiblePath")>
Partial Public Class AccessiblePath : Implements IContainer(Of AccessiblePath), INamed
    'Para treeviews...
    Public Property Path As String Implements INamed.Name
    Public Property IsFile As Boolean
    Public Property IsAllowed As Boolean
    Public Property Items As IEnumerable(Of AccessiblePath) Implements IContainer(Of AccessiblePath).Items
        Get
            Return _SubParts
        End Get
        Set(value As IEnumerable(Of AccessiblePath))
            ' The flag is reset first, so a null or empty value leaves it False; it reflects only
            ' the children present at this assignment.
            _IsAnySubPartAllowed = False
            If value IsNot Nothing Then
                For Each subPath In value
                    ' FullPath depends on this parent link.
                    subPath._Parent = Me
                    If subPath.IsAllowed Or subPath.IsAnySubPartAllowed Then
                        _IsAnySubPartAllowed = True
                    End If
                Next
            End If
            _SubParts = value
        End Set
    End Property
    Private _SubParts As IEnumerable(Of AccessiblePath)
    Private _IsAnySubPartAllowed As Boolean

    Public ReadOnly Property IsAnySubPartAllowed As Boolean
        Get
            Return _IsAnySubPartAllowed
        End Get
    End Property

    <NoSerialize()>
    Public ReadOnly Property Parent As AccessiblePath
        Get
            Return _Parent
        End Get
    End Property
    Private _Parent As AccessiblePath

    Public Function FullPath() As String
        ' A root with an empty Path is left out, so root "" → "x" → "y" gives "x/y", not "/x/y".
        If Parent Is Nothing OrElse Parent.Path.IsNullOrEmpty Then Return Path
        Return Parent.FullPath & "/" & Path
    End Function

    Public Sub AddSubParts(paths As IEnumerable(Of String), fileList As IEnumerable(Of String))
        If paths.IsNullOrEmpty Then Return
        ' An existing child with the same segment is reused, so repeated paths create no
        ' duplicates.
        Dim subPart = Items.EmptyIfNull.FirstOrDefault(Function(p) p.Path = paths.First)
        If subPart Is Nothing Then
            subPart = New AccessiblePath With {.Path = paths.First, .IsAllowed = True}
            ' Assigning through the Items setter sets the new child's parent and refreshes the
            ' flag; children stay sorted by Path.
            Items = Items.EmptyIfNull.Concat({subPart}).OrderBy(Function(p) p.Path).ToList
            ' This must follow the Items assignment, because FullPath needs the parent link just
            ' set.
            subPart.IsFile = fileList.Contains(subPart.FullPath)
        End If
        ' Recursion consumes one segment per level and stops at the empty sequence; {"a","b"}
        ' creates "a", then "a/b".
        subPart.AddSubParts(paths.Skip(1), fileList)

    End Sub

    Public Overrides Function ToString() As String
        Return FullPath()
    End Function
End Class
