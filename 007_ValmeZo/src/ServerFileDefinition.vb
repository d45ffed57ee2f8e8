' Describes a file or directory on the server, built from a location and linked to a parent so
' that paths can be composed. A directory's path segment is its Name and a file's is its FileName,
' and full paths are joined with "/" up the Parent chain. Read-only and delete rights come from
' the FileLocation, and a missing location makes the entry read-only and not deletable.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public MustInherit Class ServerFileDefinition
  Implements IFileDefinition

  Property Name As String
  Property Guid As String Implements IFileDefinition.Guid

  Property FileName As String Implements IFileDefinition.FileName

  Property Location As FileLocation Implements IFileDefinition.Location

  Public ReadOnly Property PathName As String Implements IFileDefinition.PathName
    Get
      If Me.IsDirectory() Then Return Name
      Return FileName
    End Get
  End Property

  Public ReadOnly Property FullPath As String Implements IFileDefinition.FullPath
    Get
      ' Stops at a parent with an empty segment, so a nameless root adds no leading slash; e.g. a
      ' root parent "docs" and a file "a.txt" give "docs/a.txt".
      If Parent Is Nothing OrElse Parent.PathName.IsNullOrEmpty Then Return Me.PathName
      Return Parent.FullPath & "/" & Me.PathName
    End Get
  End Property

  Public ReadOnly Property NameWithoutOrderString As String Implements IFileDefinition.NameWithoutOrderString
    Get
      Return Name?.QuitarNomenclaturaDeOrden
    End Get
  End Property

  Public Overridable ReadOnly Property IsReadOnly As Boolean Implements IFileDefinition.IsReadOnly
    Get
      ' Location is typed FileLocation, so this test fails only when it is Nothing, which counts
      ' as read-only.
      If TypeOf Location Is FileLocation Then
        Return DirectCast(Location, FileLocation).IsReadOnly
      Else
        Return True
      End If
    End Get
  End Property


  Public Overridable ReadOnly Property AllowDelete As Boolean Implements IFileDefinition.AllowDelete
    Get
      If TypeOf Location Is FileLocation Then
        ' Deletion is allowed exactly when the location is not read-only.
        Return Not DirectCast(Location, FileLocation).IsReadOnly
      End If
      Return False
    End Get
  End Property

  Property Parent As ServerFileDefinition
  Sub New()
  End Sub

  Sub New(sourceLocation As ILocation)
    Name = sourceLocation.Name
    ' Only a FileLocation source sets Location and FileName; any other ILocation leaves them
    ' Nothing, so the entry is read-only and not deletable.
    If TypeOf sourceLocation Is FileLocation Then
      Dim fileDefinition = DirectCast(sourceLocation, FileLocation)
      Me.Location = fileDefinition
      Me.FileName = fileDefinition.FileName
    End If

  End Sub
  Public Function ReadAllText() As String
    Return Location.ReadAllText
  End Function

  Public Overridable Sub Delete() Implements IFileDefinition.Delete
    ' Does nothing when Location is Nothing.
    If TypeOf Location Is FileLocation Then
      Location.Delete()
    End If
  End Sub
End Class
