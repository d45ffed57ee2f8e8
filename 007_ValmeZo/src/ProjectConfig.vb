' Holds project settings read from the YAML file Project.txt in the project directory. If that
' file is absent, ProjectName is taken from the directory name and both flags stay True.
Imports Sydadex.Sql

Public Class ProjectConfig
    Implements IYamlConfig
    Public Const FileName As String = "Project.txt"

    Public Property ProjectName As String
    Public Property NorterenEnabled As Boolean = True
    Public Property AllowManualDedicationImputation As Boolean = True
    <NoSerialize> Public Property Directory As IO.DirectoryInfo

    Public Sub New()
    End Sub

    Sub New(dir As IO.DirectoryInfo)
        Directory = dir
        Dim rootFile = dir.Combine(FileName)
        If rootFile.Exists Then
            rootFile.YamlDeserializeInto(Of ProjectConfig)(Me)
        Else 'For compatibility
            Me.ProjectName = dir.Name
        End If
    End Sub

End Class
