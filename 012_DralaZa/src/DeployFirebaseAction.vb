' Deploys a Firebase project found from a given directory by running the Firebase tool and
' checking its captured output.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployFirebaseAction
    Inherits DeployAction

    Private ReadOnly Directory As DirectoryInfo

    Public Sub New(dir As DirectoryInfo)
        Directory = dir
    End Sub

    ''' <summary>
    ''' Throws if no firebase.json is found. It then makes that folder the process's current
    ''' directory, runs the deploy with its output sent to a temp text file, and throws with that
    ''' file's path unless the completion text appears in it.
    ''' </summary>
    Protected Overrides Sub InvokeDeploy(engine As EngineContext)

        If FirebaseDirectory Is Nothing Then Throw New FileNotFoundException("No se ha encontrado firebase.json")

        FirebaseDirectory.SetAsCurrent

        Dim fileResult = TempDirectory.GetTempTxtFile()

        Files.Firebase.Start($"deploy > {fileResult.FullName.EntrecomillaDoble}").WaitForExit()

        If fileResult.ReadAllText.Contains("Deploy complete!") = False Then Throw New SydadexException($"Deploy incompleto ({fileResult.FullName})")

    End Sub

    Public ReadOnly Property FirebaseDirectory As DirectoryInfo
        Get

            ' Nothing when FindOut finds no firebase.json, which also leaves the path in
            ' ShortDescription empty.
            Return Directory.FindOut("firebase.json")?.Directory

        End Get
    End Property

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Deploy Firebase: {FirebaseDirectory?.FullName}"
        End Get
    End Property

End Class
