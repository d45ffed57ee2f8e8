''' <summary>
''' A database schema used by the project's files. Without a name it stands for the whole project.
''' </summary>
Public Class Schema

    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property Name As String

    Public Sub New(project As Proyecto)
        Me.New(project, Nothing)
    End Sub

    Public Sub New(project As Proyecto, name As String)
        Me.Project = project
        Me.Name = name
    End Sub

    Public Overrides Function ToString() As String
        Return If(Name, Project?.Name)
    End Function
End Class
