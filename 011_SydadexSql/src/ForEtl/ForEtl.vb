Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>
''' Marks the property that points back at the object holding this one (SydadexFile.Project): it is set by the
''' holder, so it is neither written to SDL nor read from it.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class ParentAttribute : Inherits NoSerialize
End Class

''' <summary>
''' Helpers the ETL engine (Sydadex.Etl) and ValmeZo call on .NET types and statements.
''' </summary>
Public Module ExtensionesParaEtl

    ''' <summary>
    ''' The top-level statements of a RenreVo script, in text order. Statements that keep their source
    ''' (IWithSourceLocation) get the given location.
    ''' </summary>
    <Extension> Public Function ToStatements(renreVo As String, Optional location As ISharedLocation = Nothing) As IEnumerable(Of IStatement)
        Dim parsed = renreVo.ParseScript
        Dim items = If(TypeOf parsed Is Programa, parsed.Items, {parsed}).Cast(Of IStatement).ToList
        If location IsNot Nothing Then
            For Each item In items.OfType(Of IWithSourceLocation)
                item.SourceFileLocation = location
            Next
        End If
        Return items
    End Function

    ''' <summary>Reads the SDL text of the file as an object of type T.</summary>
    <Extension> Public Function SydadexDeserialize(Of T)(file As FileInfo) As T
        Return file.ReadAllText.SydadexDeserialize(Of T)
    End Function

    ''' <summary>The same folder, its path ending in the directory separator.</summary>
    <Extension> Public Function AddEndingSlashIfMissing(dir As DirectoryInfo) As DirectoryInfo
        If dir Is Nothing Then Return Nothing
        If Path.EndsInDirectorySeparator(dir.FullName) Then Return dir
        Return New DirectoryInfo(dir.FullName & Path.DirectorySeparatorChar)
    End Function

    ''' <summary>A deep copy made by writing the object to SDL and reading it back (ObviDex Duplicate, ValmeZo).</summary>
    <Extension> Public Function SydadexClone(Of T)(obj As T) As T
        If obj Is Nothing Then Return Nothing
        Return obj.SydadexSerialize.SydadexDeserialize(Of T)
    End Function

    ''' <summary>The items without the given one (every item equal to it).</summary>
    <Extension> Public Function ExceptOne(Of T)(items As IEnumerable(Of T), item As T) As IEnumerable(Of T)
        Return items.Where(Function(i) Not Object.Equals(i, item))
    End Function

End Module

Partial Friend Class CreateProcedureStm

    Public ReadOnly Property BodyTableName As String Implements ICreateProcedure.BodyTableName
        Get
            Dim tables = TargetTables.Select(Function(t) t.FullName).Distinct(StringComparer.OrdinalIgnoreCase).ToList
            Return If(tables.Count = 1, tables.Single, Nothing)
        End Get
    End Property

    Public ReadOnly Property Autonamed As Boolean? Implements ICreateProcedure.Autonamed
        Get
            If BodyTableName Is Nothing OrElse ProcedureName Is Nothing Then Return False
            Dim table = TargetTables.First
            Return table.DefaultLoadProcedureNameIdentifier.FullName.Equals(ProcedureName.FullName, StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

End Class
