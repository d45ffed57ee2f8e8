' Reads embedded resources from the assembly's "<assembly name>.g.resources" manifest stream and
' copies them to disk. ResourcesNames lists the keys under "resources/". Entries deserializes the
' index resource "resources/resources.dic" into ResourceEntry items that map each resource key to
' a relative output path. CopyTo walks those items and writes each resource's bytes to its file.
' Every read opens and disposes its own ResourceReader, so calls share no reader state.
Imports Sydadex.Sql
Imports Sydadex.Sql.CoreModule
Imports System.IO.Compression
Imports System.Resources
Imports System.Reflection

Public Class ResourceBuilder

    Public Sub New(assembly As Assembly)
        Me.Assembly = assembly
    End Sub
    Public ReadOnly Property Assembly As Assembly

    Private Function ResourceReader() As ResourceReader
        Dim name = $"{Assembly.GetName.Name}.g.resources"
        Dim s = Assembly.GetManifestResourceStream(name)
        Return New ResourceReader(s)
    End Function

    Public ReadOnly Property ResourcesNames As IEnumerable(Of String)
        Get
            Dim names As IEnumerable(Of String)
            ' The query is lazy, so ToList must run inside the Using block; enumerating it after
            ' the reader is disposed would use a closed reader.
            Using entries As ResourceReader = Me.ResourceReader()

                Dim q = From r In entries.OfType(Of DictionaryEntry)()
                        Let key = CStr(r.Key)
                        Where key.StartsWith("resources/")
                        Select key

                names = q.ToList()
            End Using
            Return names
        End Get
    End Property

    Public Const ResourcesEntriesName = "resources/resources.dic"
    Public Function Entries() As IEnumerable(Of ResourceEntry)
        ' Without the index resource an empty array is returned, so CopyTo(dir) writes nothing.
        If Me.ResourcesNames.Contains(ResourcesEntriesName) Then
            Dim raw = ReadResource(ResourcesEntriesName)
            Dim resourcesEntriesJson = raw.ReadString()
            Dim q = resourcesEntriesJson.SydadexDeserialize(Of List(Of ResourceEntry))()
            Return q
        End If
        Return New ResourceEntry() {}
    End Function

    Public Sub CopyTo(dir As IO.DirectoryInfo)
        For Each entry In Me.Entries
            Dim output = dir.Combine(entry.Path)
            CopyTo(output, entry)
        Next
    End Sub

    Friend Sub CopyTo(out As IO.FileInfo, entry As ResourceEntry)
        out.Directory.CreateIfNotExists
        Using rawRes As IO.MemoryStream = Me.ReadResource(entry.ResourceName)
            out.WriteBinaryStream(rawRes)
        End Using
    End Sub

    Public Function ReadResource(resourceName As String) As IO.MemoryStream
        Dim data As Byte() = Nothing
        Using res As ResourceReader = Me.ResourceReader
            Dim type As String = Nothing
            res.GetResourceData(resourceName, type, data)
            ' GetResourceData puts a 4-byte length prefix before byte-array and stream data, so
            ' those bytes are skipped. For example, a 104-byte buffer yields a stream over bytes 4
            ' to 103.
            Const start As Integer = 4

            Return New IO.MemoryStream(data, start, data.Length - start)

        End Using
    End Function

End Class
