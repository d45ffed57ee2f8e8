' Keeps a directory as its localizator string and resolves it back through the engine; a Nothing
' Location gives a Nothing directory location.
Imports System.ComponentModel.DataAnnotations

<Image(Images16.Folder, Images32.Folder)> Public Class GenericFileStore
    Inherits FileStore
    <Required>
    Public Property Location As String
    Public Sub New()
    End Sub
    Public Sub New(name As String, dir As IO.DirectoryInfo)
        Me.Name = name
        Me.Location = dir.ToDirectoryLocation.Localizator
    End Sub

    Public Overrides Function DirectoryLocation(engine As EngineContext) As IDirectoryLocation
        Return Me.Location?.ToDirectoryLocation(engine)
    End Function
End Class
