' An item with no expression counts as a folder.
Imports System.Runtime.CompilerServices

Public Module ExtensionsOfCubeItem
    <Extension()>
    Public Function IsFolder(item As ICubeItem) As Boolean
        Return item.Expression Is Nothing
    End Function

End Module
