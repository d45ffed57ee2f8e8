' Loads every XML file matching Pattern under Directory and its subdirectories, oldest
' modification date first, each as a BulkXmlAction, and finally adds a merge view over them. Files
' whose names come back from the SkipFiles query are left out, so Invoke refreshes that skip set
' before counting files or building sub-actions. When TargetDatabase is set, that database is
' created and a connection cloned for it is given to every file load.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

<SDL("BULK XML SET")>
<Category("Bulk")>
Public Class BulkXmlSetAction
    Inherits EngineAction

    Public Property Directory As DirectoryInfo

    ''' <summary>
    ''' Archivo con la información del schema: tablas, columnas, tipos e identation
    ''' </summary>
    Public Property SchemaFile As FileInfo

    Public Property Pattern As String = "*.xml"


    Public Property TargetDatabase As String
    Public Property TargetSchema As String = "xml"

    Public Property CleanMode As CleanTableMode = CleanTableMode.Delete

    Public Property SkipFiles As ISydadexConsulta

    Private _XmlFiles As IEnumerable(Of FileInfo)
    Public Function XmlFiles() As IEnumerable(Of FileInfo)
        If _XmlFiles Is Nothing Then

            ' The file list is scanned once and cached, but the skip filter below runs on every
            ' call, so a new skip set takes effect without a rescan.
            _XmlFiles = Me.Directory.
                 GetFilesAllDirectories(Me.Pattern).
                 OrderBy(Function(f) f.ModificationDate()).
                 ToList()
        End If
        ' Skipping matches the bare file name, so files with equal names in different
        ' subdirectories are all skipped.
        Return From f In _XmlFiles
               Where Not Me.SkipNames.Contains(f.Name)

    End Function

    Private SkipNames As New HashSet(Of String)

    Public Function Mb() As Double
        Return XmlFiles().Sum(Function(f) f.Mb())
    End Function

    Public Function Connection(engine As EngineContext) As IDataSource
        If TargetDatabase IsNot Nothing Then
            Return engine.Connection.CloneWithDefaultDatabase(TargetDatabase)
        End If
        Return Nothing
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim con = Me.Connection(engine)
        If con IsNot Nothing Then '' hay que crear la base de datos
            Dim act = New CreateDatabaseAction(TargetDatabase)
            act.Execute(engine)
        End If


        '' Calcula la lista de archivos que deben ser saltados por ya ser cargados
        CalculateSkipNames(engine)

        Logger.WriteMessage(String.Format(Language.Literals.LoadOfParameterFilesStartsParenthesesParameterMb, XmlFiles().Count(), Me.Mb()), MessageStyle.Normal)
        ' Zero sub-actions only happens with zero pending files, because the merge view is added
        ' only when files remain.
        If Me.SubActions().Count() = 0 Then
            Logger.WriteLine(Language.Literals.ThereIsNoFilePendingToLoad)
            Exit Sub
        End If

        For Each sub_ In Me.SubActions()
            If TypeOf sub_ Is BulkXmlAction Then
                DirectCast(sub_, BulkXmlAction).Connection = con
            End If

            engine.Execute(sub_)
        Next
    End Sub

    Private Sub CalculateSkipNames(engine As EngineContext)
        SkipNames.Clear()

        ' Sub-actions are discarded along with the old skip set, since the ones CreateActions
        ' builds depend on which files are skipped.
        Me.ForgetSubActions()

        If Me.SkipFiles IsNot Nothing Then
            Dim data = SkipFiles.Execute(engine)
            For Each row As DataRow In data.Rows
                ' Only the first column of each returned row is read, as a file name.
                SkipNames.Add(CStr(row(0)))
            Next
        End If
    End Sub


    Public Overrides Function ToString() As String
        Return $"BULK XML SET ({XmlFiles().Count()} files, {Me.Mb()} Mb.)"
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Dim i = 0
        ' The prefix width is one more than the digits of the file count. For 12 files this gives
        ' "D3", so prefixes run "001" to "012" and sort in load order.
        Dim qDigits = "D" + CStr(CInt(Me.XmlFiles().Count()).ToString().Length + 1)

        For Each file In Me.XmlFiles()
            i += 1 '' Contador para prefijo
            Dim sub_ = New BulkXmlAction() With {
            .File = file,
            .SchemaFile = Me.SchemaFile,
            .TargetSchema = Me.TargetSchema,
            .CleanMode = Me.CleanMode,
            .TablePrefix = i.ToString(qDigits)
            }
            Yield sub_
        Next

        '' Inserta el merge
        If Me.XmlFiles().Count() <> 0 Then
            Yield New CreateMergeViewAction(Me)
        End If


    End Function
End Class
