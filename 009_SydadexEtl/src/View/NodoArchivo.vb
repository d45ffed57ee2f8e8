' Shows one file on disk as a tree node whose icon, font weight, commands and warnings depend on
' whether the project tracks a matching SydadexFile. The constructor finds that entry by file
' identity, and each assignment to SydadexFile runs RefreshView. As a result, the node's look and
' command list follow inclusion, and the tracked entry's Excluded and Deleted events. Double-click
' dispatch and the Delete and Include commands act on the FileInfo and then bring the node back in
' step.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodoArchivo
    Inherits Nodo

    Protected ReadOnly Project As Proyecto
    Protected ReadOnly FileInfo As FileInfo

    ''' <summary>
    ''' Field order matters: the SydadexFile setter calls RefreshView, which reads FileInfo, so
    ''' FileInfo must be assigned first.
    ''' </summary>
    Sub New(pyto As Proyecto, fi As FileInfo)
        Project = pyto
        FileInfo = fi
        Texto = fi.Name
        ComandoDobleClick = DoubleClickCommand
        ' The match uses IsSameFile rather than the name. FirstOrDefault gives Nothing for a file
        ' the project does not track, and RefreshView treats that like an excluded file.
        SydadexFile = Project.SydadexFiles.Where(Function(f) f.FileInfo.IsSameFile(FileInfo)).FirstOrDefault
        ObtenedorAvisos = AddressOf Warnings
        If fi.Is(Common.FileExtensions.SQL) OrElse fi.Is(FileExtensions.sql) Then
            ' Only files with one of the two SQL extension constants get drop text: a markdown
            ' link to the file, relative to the project folder.
            TextoDrop = fi.ToFileLocation.ToMarkdownLink(pyto.Carpeta.ToDirectoryLocation, False)
        End If
    End Sub

#Region "Proyecto"

#Region "SydadexFile"

    ''' <summary>
    ''' Because this is WithEvents, the Handles clauses below follow whichever SydadexFile is
    ''' assigned, and handlers on the previous one are detached.
    ''' </summary>
    Private WithEvents _SydadexFile As SydadexFile
    Public Property SydadexFile As SydadexFile
        Get
            Return _SydadexFile
        End Get

        Set(value As SydadexFile)
            _SydadexFile = value
            RefreshView()
        End Set
    End Property

    Private Sub RefreshView()
        ' The weight is reset first, so a file that has just been excluded loses the semi-bold
        ' weight set on an earlier refresh.
        FontWeight = FontWeights.Normal
        If SydadexFile Is Nothing OrElse SydadexFile.IsExcluded Then
            Icono = FileInfo.Icono
        Else
            FontWeight = FontWeights.SemiBold
            Icono = SydadexFile.Icon
        End If

        ' The lock icon overrides either icon chosen above.
        If FileInfo.IsEncrypted Then
            Icono = Recursos.BitmapImage("Resources/img/16x16/lock.png")
        End If
        ' The command list is rebuilt because FileCommands yields a different set for tracked and
        ' untracked files.
        Comandos = FileCommands()
    End Sub

    Private Sub _SydadexFile_Deleted(sender As Object, e As EventArgs) Handles _SydadexFile.Deleted
        RemoveNode()
    End Sub

    Private Sub _SydadexFile_Excluded(sender As Object, e As EventArgs) Handles _SydadexFile.Excluded
        RefreshView()
    End Sub

#End Region

#End Region

#Region "Archivo"

    Public Sub DeleteFileInfo()
        ' Deletion needs the file to exist at this moment and the user to confirm. A failure is
        ' shown in a box instead of being thrown.
        If FileInfo.ExistsNow() AndAlso UserInteraction.Question({ValmeZo.Language.Literals.AskEnsureWantDeleteTheFile, FileInfo.FullName}) Then
            Try
                FileInfo.Delete()
            Catch ex As Exception
                UserInteraction.Box(ex)
            End Try
        End If
        ' This runs even after a cancel or a failure, so the node disappears only when the file is
        ' really gone.
        DeleteNodeIfNotExists()
    End Sub

    Public Sub DeleteNodeIfNotExists()
        If Not FileInfo.ExistsNow Then RemoveNode()
    End Sub

    Public Sub IncludeToProject()
        ' Going through the setter switches the event hookup and refreshes the icon and commands
        ' to the included state.
        SydadexFile = Project.IncludeFile(FileInfo)
    End Sub

#End Region

#Region "ACCIONES"


    Protected ReadOnly DoubleClickCommand As New Comando(AddressOf OnDoubleClick)
    Public Sub OnDoubleClick()
        Dim ext = FileInfo.FileExtension
        ' Ctrl+double-click skips the extension dispatch and opens the file as plain text.
        If Device.IsControlKeyDown Then
            FileInfo.OpenWithTextEditor
            Exit Sub
        End If
        If ext.Is(FileExtensions.sql) Then
            Dim fl As FileLocation = FileInfo.ToFileLocation
            fl.EditDisplayFile(Project.CreateEngineContext, Project.CatalogsDefinitions)
        ElseIf ext.Is(FileExtensions.JSON) Then
            Wpf.Paneles.PanelJsonViewer.ShowDialog(FileInfo.ReadAllText, FileInfo.ToFileLocation)
        ElseIf ext.Is(FileExtensions.CSV) Then
            FileInfo.EditCSV()
        Else
            ' Other extensions open in the ETL editor when supported, and otherwise through Start.
            If FileInfo.FileExtension.CanBeOpenedInEtlTextEditor Then
                Me.AbrirEnEditor(FileInfo)
            Else
                FileInfo.Start
            End If
        End If
    End Sub

#End Region

#Region "AVISOS"

    Public Iterator Function Warnings() As IEnumerable(Of Aviso)
        ' At most one warning is produced, carrying the tracked file's error.
        If SydadexFile IsNot Nothing AndAlso SydadexFile.HasErrors Then
            Yield New Aviso(SydadexFile.Error)
        End If
    End Function

#End Region

#Region "COMANDOS"

    Protected Iterator Function FileCommands() As IEnumerable(Of Comando)
        Dim view = Me.MainViewModel?.MainWindow?.CodeView
        ' An untracked or excluded file gets the generic file commands, with RefreshView as
        ' callback, then Delete, a Nothing entry and Include. A tracked file gets only its
        ' SydadexFile's commands.
        If SydadexFile Is Nothing OrElse SydadexFile.IsExcluded Then
            For Each c In FileInfo.Commands(view, Project, AddressOf RefreshView)
                Yield c
            Next
            Yield New Comando(ValmeZo.Language.Literals.Delete, AddressOf DeleteFileInfo)
            Yield Nothing
            Yield New Comando(ValmeZo.Language.Literals.IncludeInTheProject, AddressOf IncludeToProject)
            Exit Function
        End If
        For Each c In SydadexFile.Commands(view, Project)
            Yield c
        Next
        Exit Function
    End Function

#End Region

End Class
End Namespace
