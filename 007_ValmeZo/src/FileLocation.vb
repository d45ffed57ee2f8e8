' Base class for a file in some storage. Derived types supply raw stream reads and writes, the
' existence check, deletion and the parent directory, and every other member here is built on
' those. All writes pass through WriteBytes into WriteStream from a MemoryStream, and all reads
' come from ReadStream, so a new storage only has to implement the MustOverride members. Text may
' begin with a YAML header between "---" lines. The header methods read the whole file, change the
' header dictionary and write back the new header with the unchanged body. Object save and load
' map properties onto that header, and the copy and HTTP helpers stream the content out.
Imports Sydadex.Sql

Partial Public MustInherit Class FileLocation
    Implements ILocation, IFileLocation
    Implements Sql.ISharedLocation
    Public MustOverride ReadOnly Property FileName As String Implements IFileLocation.FileName
    Public MustOverride ReadOnly Property Localizator As String Implements ILocation.Localizator
    Public MustOverride ReadOnly Property IsReadOnly As Boolean Implements IFileLocation.IsReadOnly
    Public MustOverride Sub WriteStream(stream As IO.Stream)
    Public MustOverride Function ReadStream() As IO.Stream
    Public MustOverride Sub UpdateReadOnlyState() Implements IFileLocation.UpdateReadOnlyState
    Public MustOverride Function Exists() As Boolean Implements ILocation.Exists
    Public MustOverride Sub Delete() Implements ILocation.Delete
    Public MustOverride Function ParentDirectory() As IDirectoryLocation Implements ILocation.ParentDirectory
    Protected Sub New()
    End Sub
    ''' <summary>
    ''' Worked out again on each read from the parent directory; NoSerialize keeps it, and the other
    ''' derived properties below, out of serialized output.
    ''' </summary>
    <Sql.NoSerialize>
    Public ReadOnly Property Root As IDirectoryLocation
        Get
            Return ParentDirectory.FindRoot
        End Get
    End Property


    <Sql.NoSerialize>
    Public ReadOnly Property FileExtension As FileExtensions
        Get
            Return FileName.GetFileExtensionFromFileName
        End Get
    End Property


#Region "NameWithoutExtension"
    Public Function NameWithoutExtension() As String
        ' IO.Path drops only the last extension: "a.tar.gz" gives "a.tar".
        Return IO.Path.GetFileNameWithoutExtension(FileName)
    End Function

#End Region

    <Sql.NoSerialize>
    Public ReadOnly Property Extension As String
        Get
            ' The first dot-separated part is skipped so that a name without a dot has no
            ' extension part; otherwise the text after the last dot is used, so "a.tar.gz" gives
            ' ".gz".
            Return "." & FileName.Split(".").Skip(1).LastOrDefault.EmptyIfNull()
        End Get
    End Property


#Region "WriteText"
    Public Overridable Sub WriteText(content As String)
        ' This uses GetBytesUTF8WithBom, while WriteJson calls GetBytes(Nothing), so the two
        ' writers can encode the same string differently.
        Dim bytes = content.GetBytesUTF8WithBom
        Me.WriteBytes(bytes)
    End Sub

#End Region

    Public Overridable Sub WriteJson(content As String)
        Dim bytes = content.GetBytes(Nothing)
        Me.WriteBytes(bytes)
    End Sub

#Region "WriteBytes"
    Public Overridable Sub WriteBytes(content() As Byte) Implements IFileLocation.WriteBytes
        ' The caller's array is wrapped, not copied, and the stream is disposed once WriteStream
        ' returns, so an override must finish with the stream before it returns.
        Using stream As New IO.MemoryStream(content)
            Me.WriteStream(stream)
        End Using
    End Sub

#End Region

#Region "ReadText"
    Public Overridable Function ReadAllText() As String Implements IFileLocation.ReadAllText
        ' Decodes the full byte content, so an override of ReadAllBytes also changes what every
        ' text reader here sees.
        Return ReadAllBytes.GetString
    End Function

    Public Function ReadText() As String
        Try
            Return Me.ReadAllText()
        Catch ex As Exception
            ' Wraps any read failure with the quoted localizator, and keeps the original exception
            ' as the inner one.
            Throw New SydadexException(String.Format(ValmeZo.Language.Literals.AProblemHasOccurredWhileReadingTheFileParameter, Localizator.EntrecomillaDoble()), ex, False)
        End Try
    End Function

#End Region
#Region "ReadBytes"
    Public Overridable Function ReadAllBytes() As Byte() Implements IFileLocation.ReadAllBytes
        ' The stream from ReadStream is disposed after its bytes are copied out.
        Using stream = ReadStream()
            Return stream.ToByteArray
        End Using
    End Function

#End Region


#Region "TryReadAllText"
    Public Function TryReadAllText() As String
        Try
            Return Me.ReadAllText()
        Catch ex As Exception
            ' Every exception is swallowed, so Nothing stands for a missing file and an unreadable
            ' one alike.
            Return Nothing
        End Try
    End Function

    Public Function JsonDeserialize(Of T)() As T
        ' Deserializes the full text, including any YAML header, unlike SydadexDeserialize.
        Return Me.ReadAllText.JsonDeserialize(Of T)()
    End Function

#End Region

    <Sql.NoSerialize>
    Public ReadOnly Property PathFromRoot As String
        Get
            Dim rt = Me.Root
            ' Without a root the path is Nothing rather than an empty string.
            If rt Is Nothing Then Return Nothing
            Return rt.RelativePath(Me)
        End Get
    End Property
    Public Function SydadexDeserialize(Of T)() As T
        ' ReadText wraps read errors; the YAML header is stripped before parsing, and this
        ' location is passed along with the text.
        Return Me.ReadText.RemoveYamlHeader.SydadexDeserialize(Of T)(Me)
    End Function

#Region "Header"
    Public Function TryReadHeaderProperty(Of T)(name As String) As T
        ' Nothing here becomes the default of T, so an Integer reads as 0 and a Boolean as False
        ' when the file is missing or the read fails.
        If Not Me.Exists Then Return Nothing
        Return Sydadex.Sql.CoreModule.[Try](Of T)(Function() Me.ReadHeaderProperty(Of T)(name), Nothing)
    End Function

    Public Function ReadHeaderProperty(Of T)(name As String) As T
        ' A header that fails to parse becomes Nothing, which also yields the default of T.
        Dim dic As Sql.ExpressionDictionary = Sydadex.Sql.CoreModule.[Try](Of Sql.ExpressionDictionary)(Function() SydadexHeader(), Nothing)
        If dic Is Nothing Then Return Nothing
        ' The parent directory's localizator, converted to GenericPathString, is handed to GetItem
        ' along with the key.
        Dim l = CType(ParentDirectory.Localizator, Sql.GenericPathString)
        Return dic.GetItem(Of T)(name, l)
    End Function

    Private Function SydadexHeader() As Sql.ExpressionDictionary
        If Not Me.Exists Then Return Nothing
        ' Reads the whole file each time just to parse its header.
        Return Me.YamlHeader.ReadExpressionDictionaryHeader
    End Function

    Public Function YamlHeader() As String
        If Me.Exists Then
            ' The header is cut from the full text, so a missing file gives Nothing instead of
            ' throwing.
            Return Me.ReadAllText.YamlHeader()
        End If
        Return Nothing
    End Function

    Public Sub WriteHeaderProperty(Of T)(name As String, value As T) Implements IFileLocation.WriteHeaderProperty
        ' Starts from the current header so that other keys survive, or from an empty dictionary
        ' when the file or its header is absent.
        Dim dic = Me.SydadexHeader.IfIsNull(New Sql.ExpressionDictionary)
        dic.SetItemOrNull(name, value)
        Me.WriteHeader(dic)
    End Sub

#Region "WriteHeader"
    Public Sub WriteHeader(header As Sql.ExpressionDictionary)
        Dim content = String.Empty
        ' Reading the body before writing keeps the existing content; a missing file gets only the
        ' header.
        If Me.Exists Then
            content = ReadContentWithoutYaml()
        End If
        Me.WriteText(header, content)
    End Sub

    Public Sub WriteText(header As Sql.ExpressionDictionary, content As String)
        WriteText(header.SydadexHeader, content)
    End Sub

    Public Sub WriteTextMantainingYaml(content As String)
        WriteText(Me.YamlHeader, content)
    End Sub

    Friend Sub WriteText(header As String, content As String)
        Dim str As New Text.StringBuilder
        ' An empty header writes only the body. Otherwise the header goes between two "---" lines,
        ' followed by one empty line and then the body with its leading whitespace trimmed.
        If Not header.IsNullOrEmpty Then
            str.AppendLine("---")
            str.AppendLine(header.TrimAllWhitespace)
            str.AppendLine("---")
            str.AppendLine()
        End If
        If Not content.IsNullOrEmpty Then
            str.Append(content.TrimStartWhitespaces)
        End If
        ' Goes through WriteText(String), so it uses the same encoding as plain text writes.
        WriteText(str.ToString)
    End Sub

#End Region

    Public Function ReadContentWithoutYaml() As String
        Return Me.ReadAllText.RemoveYamlHeader
    End Function
#End Region

    Public Sub DeleteIfExists()
        If Me.Exists Then
            Me.Delete()
        End If
    End Sub
    Public Function ToReportDefinition() As ReportDefinition
        Return New ReportDefinition(Me)
    End Function

    Public Function YamlValue(Of T)(key As String, Optional defaultValue As T = Nothing) As T
        ' defaultValue is only used when the file exists; a missing file returns the default of T.
        If Not Exists() Then Return Nothing
        Dim dic As New YamlDictionary(Me)
        Return dic.GetValue(key, defaultValue)
    End Function

    Public Function YamlContainsKey(key As String) As Boolean
        Dim dic As New YamlDictionary(Me)
        Return dic.ContainsKey(key)
    End Function
    Public Function ChangeExtension(extensionWithDot As String) As FileLocation
        ' "report.rep" with ".metadata" gives the sibling "report.metadata"; an argument without
        ' the leading dot throws.
        If Not extensionWithDot.StartsWith(".") Then Throw New NotImplementedException
        Return Me.ParentDirectory.Combine(Me.NameWithoutExtension + extensionWithDot)
    End Function

    Public Function TrySydadexDeserialize(Of T)() As T
        Return Sydadex.Sql.CoreModule.[Try](Of T)(Function() Me.SydadexDeserialize(Of T)(), Nothing)
    End Function


    Public Sub CreateIfNotExists() Implements IFileLocation.CreateIfNotExists
        If Not Exists() Then
            ' An existing file is left untouched; otherwise empty text is written through
            ' WriteText.
            WriteText(String.Empty)
        End If
    End Sub

#Region "OBjectSerialization"
    Public Sub SaveObject(Of T)(item As T)
        ' The public overload always stores Nothing values as well.
        SaveObject(item, False)
    End Sub
    Private Sub SaveObject(Of T)(item As T, skipNulls As Boolean)
        Dim dic = SydadexHeader.IfIsNull(New Sql.ExpressionDictionary)
        ' Properties come from GetType(T), not from the runtime type of item, so a derived object
        ' passed as its base type saves only the base properties.
        Dim tp = GetType(T).SerializationType
        If tp Is Nothing Then tp = GetType(T)
        For Each pro In tp.GetSerializableProperties
            Dim val = pro.GetValue(item)
            val = pro.ConvertValueForSerializeAsString(val)
            ' With skipNulls set, a Nothing value removes any stale key instead of storing
            ' Nothing.
            If Not skipNulls OrElse val IsNot Nothing Then
                dic.SetItemOrNull(pro.Name, val)
            Else
                dic.RemoveIfExists(pro.Name)
            End If
        Next
        ' WriteHeader rewrites only the header, so the body and any extra header keys are kept.
        WriteHeader(dic)
    End Sub

    Public Function ReadObject(Of T)() As T
        ' Each header key that matches a property with a setter is converted to that property's
        ' type; keys with no such property are ignored.
        Dim r = Sydadex.Sql.ExtensionesDeType.Create(GetType(T), Nothing)
        Dim dic = SydadexHeader()
        For Each item In dic.Keys
            Dim pro = Sydadex.Sql.ExtensionesDeType.GetPropertyByName(GetType(T), item)
            If pro IsNot Nothing AndAlso pro.SetMethod IsNot Nothing Then
                Dim val = Sydadex.Sql.ExtensionesDeType.CreateFrom(pro.PropertyType, dic(item), Nothing)
                pro.SetValue(r, val)
            End If
        Next
        Return r
    End Function
#End Region


    Public Function GuidOfDocumentationItem() As String
        ' Text before the first "-", trimmed, so "1234 - Intro.md" gives "1234".
        Return FileName.Split("-").FirstOrDefault.TrimAllWhitespace
    End Function

    Public Function SydadexDeserializeGuid() As String
        Return Me.ReadAllText.ReadProperty(Of String)("Guid")
    End Function

    Public Sub TryDelete()
        Try
            Delete()
        Catch ex As Exception
            ' Failures are handed to ExcepcionSilenciosa instead of being raised.
            ex.ExcepcionSilenciosa()
        End Try
    End Sub

    Public Sub UpdateAndSaveDocumentServer()
        Dim ds = Me.FindDocumentServer
        If ds IsNot Nothing Then
            ' Only .metadata files refresh catalog items and only .rep files refresh report items;
            ' other extensions do nothing.
            If FileExtension = FileExtensions.metadata Then
                ds.RefreshServerItemsAndSave(DocumentServerItemKind.Catalog)
            ElseIf FileExtension = FileExtensions.rep Then
                ds.RefreshServerItemsAndSave(DocumentServerItemKind.Report)
            End If
        End If

    End Sub

    Public Function ToCatalogDefinition() As CatalogDefinition
        Return New CatalogDefinition(Me)
    End Function
    Public Function IsHidden() As Boolean
        ' Only FileInfoLocation can report hidden; every other location returns False.
        Return TypeOf Me Is FileInfoLocation AndAlso Me.Cast(Of FileInfoLocation).File.Hidden
    End Function

#Region "Copy and Move"
    Public Sub CopyToFile(target As IO.FileInfo)
        ' The target file is deleted and created empty before the stream copy, so its old content
        ' is replaced.
        target.DeleteIfExists(Nothing)
        ExtensionesDeFileInfo.CreateFile(target)
        Me.CopyToFile(target.ToFileLocation)
    End Sub

    Public Function CopyToFile(target As FileLocation) As FileLocation
        ' The source stream is disposed after the target has written it; the target is returned to
        ' allow chaining.
        Using stream = Me.ReadStream
            target.WriteStream(stream)
        End Using
        Return target
    End Function

    Public Function MoveToFile(target As FileLocation) As FileLocation
        ' The source is deleted only after the copy returns, so a failed copy leaves it in place.
        Me.CopyToFile(target)
        Me.DeleteIfExists()
        Return target
    End Function

#End Region


    Public Function TryToFileInfo() As IO.FileInfo
        Return Me.[TryCast](Of FileInfoLocation)?.File
    End Function

    Public Function GetAsFileInfo() As IO.FileInfo
        If TypeOf Me Is FileInfoLocation Then Return Me.Cast(Of FileInfoLocation).File
        ' Other locations are copied into a temporary file with the same extension; changes to
        ' that copy are not written back.
        Dim r = TempDirectory.GetTempFile(Me.FileExtension)
        Me.CopyToFile(r)
        Return r
    End Function

    Public Function ToHttpResponseMessage() As Net.Http.HttpResponseMessage
        If Me.Exists Then
            Return Me.ToHttpContent.ToHttpResponseMessage
        Else
            ' A missing file becomes a 404 response rather than an exception.
            Return Net.HttpStatusCode.NotFound.ToHttpResponseMessage
        End If
    End Function
    Public Function ToHttpContent() As Net.Http.HttpContent
        If TypeOf Me Is FileInfoLocation Then Return Me.Cast(Of FileInfoLocation).File.ToHttpContent
        Dim cont As Net.Http.HttpContent
        If Me.FileName.ToPathString.IsPlainText Then
            ' Plain-text files are sent as a string built by PlainContent, with the flag set only
            ' for .scss files.
            Dim text = Me.ReadAllText.PlainContent(Me.FileExtension = FileExtensions.scss)
            Dim enc As System.Text.Encoding = Nothing
            ' A Nothing encoding makes StringContent use UTF-8.
            cont = New Net.Http.StringContent(text, enc)
        Else
            ' The open stream now belongs to the content and is disposed along with it.
            cont = New Net.Http.StreamContent(Me.ReadStream)
        End If
        cont.SetContentTypeFromFileName(Me.FileName)
        Return cont
    End Function

    Public Overrides Function ToString() As String
        ' Type name and localizator, such as "FileInfoLocation: " followed by the path.
        Return String.Format("{0}: {1}", Me.GetType.Name, Me.Localizator)
    End Function


End Class
