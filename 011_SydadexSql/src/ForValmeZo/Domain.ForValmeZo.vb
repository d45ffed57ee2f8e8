Imports System.Reflection

''' <summary>Marks the assembly that stands for the program (EntryAssembly), whatever process loads it.</summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class EntryAssemblyMarkAttribute
    Inherits Attribute
End Class

Partial Public Module CurrentDomain

    ''' <summary>The loaded assembly that carries EntryAssemblyMarkAttribute, or Nothing.</summary>
    Public ReadOnly Property AssemblyWithEntryAssemblyMark As Assembly
        Get
            Return LoadedAssemblies.FirstOrDefault(Function(a) a.GetCustomAttributes(GetType(EntryAssemblyMarkAttribute), False).Any)
        End Get
    End Property

End Module

Partial Public Module Directories

    ''' <summary>
    ''' The directories the "{special:name}" paths name, by that name (documents, temp, desktop...), with
    ''' their folder on this machine; the ones this machine lacks are left out.
    ''' </summary>
    Public ReadOnly Property NamedDirectories As IDictionary(Of String, String)
        Get
            Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each special In [Enum].GetValues(Of Global.Sydadex.Sql.SpecialDirectories)
                Dim folder = GetSpecialDirectory(special)
                If folder IsNot Nothing Then result(special.DescriptionAttribute) = folder.FullName
            Next
            For Each pair In SavedNamedDirectories().EmptyIfNull
                result(pair.Key) = pair.Value
            Next
            Return result
        End Get
    End Property

End Module
