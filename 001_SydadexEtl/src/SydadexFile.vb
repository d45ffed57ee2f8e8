' Represents one project SQL file: it parses the file text into statements on first use, caches
' them, and wraps them per requested StatementInfo subtype through reflection, using each
' subtype's TipoCreate attribute and its (SydadexFile, IStatement) constructor. A
' FileSystemWatcher on the file clears every cache and notifies the project on any change, so the
' next access reads the file again. Files holding a STRATEGY statement are parsed without
' stripping the YAML header and are never deployable. A parse failure is kept in Excepcion and
' surfaces through HasErrors and Error.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO
Imports System.Reflection
Imports System.Collections.Concurrent

Public Class SydadexFile : Implements IFile

    <Parent>
    Public Property Project As Proyecto

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only ActualizarWatcher configures this watcher; it is declared WithEvents so watcher_Changed
    ''' receives its events.
    ''' </summary>
    Friend WithEvents FileWatcher As New FileSystemWatcher

    Public Sub New(p As Proyecto, fi As FileInfo)
        ' Project must be set before FilePath, because the FilePath setter rebuilds FileInfo from
        ' Project.Carpeta and arms the watcher; with the order reversed, FileInfo would be Nothing
        ' and no watcher would start.
        Me.Project = p
        Me.FilePath = p.Carpeta.TraversalRelativePath(fi)
    End Sub

    Private _FilePath As String

    Public Property FilePath As String
        Set(value As String)
            _FilePath = value
            ' Clears the cached FileInfo so it is rebuilt from the new path before the watcher is
            ' pointed at that path.
            _FileInfo = Nothing
            Me.ActualizarWatcher()
        End Set
        Get
            Return _FilePath
        End Get
    End Property

    ''' <summary>
    ''' While tests run, the watcher stays off unless this flag is set.
    ''' </summary>
    Friend Shared TestActiveWatcher As Boolean = False

    Friend Sub ActualizarWatcher()
        ' Does nothing if the file is missing. Instrucciones calls this again, so a file created
        ' later is watched once it is first read.
        If FileInfo IsNot Nothing AndAlso FileInfo.ExistsNow Then
            If Not CurrentDomain.IsTesting OrElse TestActiveWatcher Then
                FileWatcher.Path = FileInfo.DirectoryName
                ' Using the file name as the filter limits events to this one file within its
                ' directory.
                FileWatcher.Filter = FileInfo.Name
                FileWatcher.NotifyFilter = NotifyFilters.DirectoryName Or NotifyFilters.FileName Or NotifyFilters.LastWrite Or NotifyFilters.LastAccess Or NotifyFilters.CreationTime
                FileWatcher.EnableRaisingEvents = True
            End If
        End If
    End Sub

    Private _FileInfo As FileInfo
    Public ReadOnly Property FileInfo As FileInfo
        Get
            If _FileInfo Is Nothing Then
                ' Stays Nothing while Project or its folder is Nothing, and the next access then
                ' tries again.
                _FileInfo = Project?.Carpeta?.Combine(FilePath)
            End If
            Return _FileInfo
        End Get
    End Property

    Public ReadOnly Property FileSize As Integer?
        Get
            ' Returns Nothing when FileInfo is Nothing or the file does not exist.
            Return If(FileInfo?.Exists, CType(Me.FileInfo.Length, Integer?), Nothing)
        End Get
    End Property

    Public ReadOnly Property FileLastWriteTime As DateTime?
        Get
            Return If(FileInfo?.Exists, CType(Me.FileInfo.LastWriteTime, DateTime?), Nothing)
        End Get
    End Property

    Public ReadOnly Property FileCreationTime As DateTime?
        Get
            Return If(FileInfo?.Exists, CType(Me.FileInfo.CreationTime, DateTime?), Nothing)
        End Get
    End Property

    Public ReadOnly Property HasErrors As Boolean Implements IFile.HasErrors
        Get
            ' Excepcion is only set when Instrucciones is evaluated, so this reflects the most
            ' recent parse.
            Return Not Me.FileInfo.ExistsNow OrElse Excepcion IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IFile.Error
        Get
            ' A missing file takes precedence over a stored parse exception.
            If Not Me.FileInfo.ExistsNow Then
                Return ValmeZo.Language.Literals.TheFileDoesNotExists
            End If
            If Excepcion IsNot Nothing Then
                Return Excepcion.Message
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Caches the wrapped statements per StatementInfo subtype. ClearInstructions empties it when
    ''' the file changes.
    ''' </summary>
    Private DicInstrucciones As New ConcurrentDictionary(Of Type, IEnumerable(Of StatementInfo))
    Private _Instrucciones As IEnumerable(Of IStatement)
    Private _FileInstructions As IEnumerable(Of IStatement)

    Private ReadOnly Property FileInstructions As IEnumerable(Of IStatement)
        Get
            If _FileInstructions Is Nothing Then
                ' Parses the raw text with any YAML header left in place. A read or parse error
                ' propagates to the caller.
                _FileInstructions = ReadFile().ToStatements()
            End If
            Return _FileInstructions
        End Get
    End Property

    Public ReadOnly Property Instrucciones() As IEnumerable(Of IStatement) Implements IFile.Instrucciones
        Get
            If _Instrucciones Is Nothing Then
                ' Returns an empty array without caching it, so each call checks again until the
                ' file exists.
                If Not Me.FileInfo.ExistsNow Then
                    Return New IStatement() {}
                End If
                Me.ActualizarWatcher()
                Try
                    Dim q As IEnumerable(Of IStatement)
                    ' Regular files have their YAML header stripped, and the result is
                    ' materialized with ToList. Strategy files reuse the raw parse.
                    If Not IsStrategyFile Then
                        q = ReadFile.RemoveYamlHeader.ToStatements()
                        _Instrucciones = q.AllInstructions.ToList
                    Else
                        _Instrucciones = FileInstructions.AllInstructions
                    End If
                    Excepcion = Nothing
                Catch ex As Exception
                    ' The failure is cached as an empty list; HasErrors stays true until a watcher
                    ' event clears the caches.
                    Excepcion = ex
                    _Instrucciones = New IStatement() {}
                End Try
            End If
            Return _Instrucciones
        End Get
    End Property

    Public ReadOnly Property InstruccionesPadre As IEnumerable(Of IStatement)
        Get
            ' Keeps only top-level statements, meaning those with no Parent.
            Return Instrucciones.Where(Function(i) i.Parent Is Nothing).ToList
        End Get
    End Property

    Friend Function Tablas() As IEnumerable(Of TableStatementInfo)
        Return GetInstrucciones(Of TableStatementInfo)()
    End Function

    Public ReadOnly Property Vistas As IEnumerable(Of ViewStatementInfo)
        Get
            Return GetInstrucciones(Of ViewStatementInfo)()
        End Get
    End Property

    Friend Function Procedures() As IEnumerable(Of ProcedureStatementInfo)
        Return GetInstrucciones(Of ProcedureStatementInfo)()
    End Function

    Public Function FindStatementByName(name As String) As StatementInfo
        ' Searches tables, then views, procedures and functions. The first match wins, so when a
        ' table and a view share a name, the table is returned.
        Dim instr As StatementInfo = Buscar(Of TableStatementInfo)(name)
        If instr Is Nothing Then instr = Buscar(Of ViewStatementInfo)(name)
        If instr Is Nothing Then instr = Buscar(Of ProcedureStatementInfo)(name)
        If instr Is Nothing Then instr = Buscar(Of FunctionStatementInfo)(name)
        Return instr
    End Function

    Friend Function Buscar(Of T As StatementInfo)(name As String) As StatementInfo
        Return Me.GetInstrucciones(Of T)().Where(Function(i) i.Name.EsIgualA(name)).FirstOrDefault
    End Function

    Public Function GetInstrucciones(Of T As StatementInfo)() As IEnumerable(Of T)
        Dim it As Type = GetType(T)
        Return GetInstructionsInternal(Of T)()
    End Function

    Private Function GetInstructionsInternal(Of T As StatementInfo)() As IEnumerable(Of T)
        Dim tipo As Type = GetType(T)
        ' Each subtype is computed once per cache lifetime. Cast(Of T) runs again on every
        ' enumeration of the result.
        Return DicInstrucciones.GetOrAdd(tipo, AddressOf CalculateInstructionsOf).Cast(Of T)
    End Function

    Private Function CalculateInstructionsOf(type As Type) As IEnumerable(Of StatementInfo)
        ' Each requested type needs a TipoCreate attribute and a (SydadexFile, IStatement)
        ' constructor; otherwise att or ctr is Nothing and this throws.
        Dim att As TipoCreateAttribute = type.GetAttribute(Of TipoCreateAttribute)()
        Dim ctr As ConstructorInfo = type.GetConstructor({GetType(SydadexFile), GetType(IStatement)})
        ' Keeps the statements whose type is listed in the attribute and builds one wrapper for
        ' each through the reflected constructor; for example, requesting IndexStatementInfo wraps
        ' every INDEX statement.
        Dim lst As List(Of StatementInfo) = Me.Instrucciones.Where(Function(i) att.Contains(i.Type)).Select(Function(i) CType(ctr.Invoke({Me, i}), StatementInfo)).ToList
        If type Is GetType(TableStatementInfo) Then
            ' Tables also include those implied by procedure loads (an explicit CreateTable, or
            ' the load itself when AddCreateTable is set) and one for each BulkInstruction.
            Dim q As IEnumerable(Of IEtlStatement) = GetInstructionsInternal(Of ProcedureStatementInfo)().SelectMany(Function(p) p.Loads)
            For Each ta In q
                If ta.CreateTable IsNot Nothing Then
                    lst.Add(New TableStatementInfo(Me, ta.CreateTable))
                ElseIf ta.AddCreateTable Then
                    lst.Add(New TableStatementInfo(Me, ta))
                End If
            Next
            For Each Tabla As BulkInstruction In GetInstructionsInternal(Of BulkInstruction)()
                lst.Add(New TableStatementInfo(Me, Tabla.Instruccion))
            Next
        End If
        Return lst
    End Function

    Public Function EsDeployable() As Boolean Implements IFile.EsDeployable
        ' A file is deployable only when it is an SQL file and not a strategy file.
        Return FileInfo.EsSql AndAlso Not IsStrategyFile()
    End Function

    Private Sub watcher_Changed(sender As Object, e As System.IO.FileSystemEventArgs) Handles FileWatcher.Changed, FileWatcher.Created, FileWatcher.Deleted, FileWatcher.Renamed
        ' Changes, creations, deletions and renames all clear the caches before the project is
        ' notified.
        Me.ClearInstructions()
        Me.Project.RaiseProjectFilesChanged()
    End Sub

    Private Sub ClearInstructions()
        Me.DicInstrucciones.Clear()
        Me._FileInstructions = Nothing
        Me._Instrucciones = Nothing
        ' This is reset too, because an edit can add or remove the STRATEGY statement.
        Me._IsStrategyFile = Nothing
    End Sub

    Public Overrides Function ToString() As String
        Return FilePath
    End Function

    Public ReadOnly Property Selects As IEnumerable(Of SelectStatementInfo)
        Get
            Return GetInstrucciones(Of SelectStatementInfo)()
        End Get
    End Property

    Public Function ContieneReferenciaA(name As String) As Boolean
        ' True when at least one select references the name.
        Return Selects.Where(Function(s) s.ContieneReferenciaA(name)).Count <> 0
    End Function

    Friend Excepcion As Exception
    Public Event Deleted As EventHandler
    Public Event Excluded As EventHandler

    Public Sub Delete()
        ' Excludes the file first, which stops the watcher. Deleted is raised only if the file is
        ' actually gone afterwards; a failed delete leaves the file excluded without raising
        ' Deleted.
        Exclude()
        FileInfo.TryDelete()
        If Not FileInfo.ExistsNow Then
            RaiseEvent Deleted(Me, EventArgs.Empty)
        End If
    End Sub

    Public Sub Exclude()
        FileWatcher.Desactivate
        Me.Project.ExcludeFile(Me)
        RaiseEvent Excluded(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property IsExcluded As Boolean
        Get
            ' Compares each excluded entry with FilePath through EsEquivalente.
            Return Project.ExcludedFiles.Any(Function(f) f.EsEquivalente(Me.FilePath))
        End Get
    End Property

    Public ReadOnly Property SchemaName As String
        Get
            ' Takes the first non-null schema from the first table, then the first procedure, then
            ' the first view. For example, a file with no tables but a procedure in schema X
            ' yields X.
            Return (New Func(Of String)() {Function() Tablas().FirstOrDefault()?.MainIdentifier?.Schema,
                Function() Procedures().FirstOrDefault()?.MainIdentifier?.Schema,
                Function() Vistas.FirstOrDefault()?.MainIdentifier?.Schema}).GetFirstNotNull
        End Get
    End Property

    Public ReadOnly Property EsWorkflow As Boolean
        Get
            ' Uses And rather than AndAlso, so all three counts are evaluated. Because Tablas
            ' includes tables created by procedure loads, a procedure whose loads create tables
            ' makes this False.
            Return Procedures().Count <> 0 And Tablas().Count = 0 And Vistas.Count = 0
        End Get
    End Property

    Private _IsStrategyFile As Boolean?

    Public ReadOnly Property IsStrategyFile As Boolean
        Get
            If _IsStrategyFile Is Nothing Then
                Try
                    _IsStrategyFile = FileInstructions.Any(Function(instruction) instruction.Type.IsIn(InstructionType.STRATEGY))
                Catch ex As Exception
                    ' Any parse failure counts as a regular file, and the error then surfaces
                    ' through Instrucciones.
                    _IsStrategyFile = False
                End Try
            End If
            Return _IsStrategyFile.Value
        End Get
    End Property

    Private Function ReadFile() As String
        ' Reading is delegated to the project's ReadSqlFile.
        Return Me.Project.ReadSqlFile(Me.FileInfo.ToFileLocation)
    End Function
End Class
