Option Explicit On
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Reflection

''' <summary>
''' Métodos de extensión para FileInfo
''' </summary>
Public Module ExtensionesDeFileInfo

    ''' <summary>
    ''' Separate caches keep a Nothing produced by the Try variant from being returned by
    ''' CronoDeserializeFast. Both are keyed only by the file, not by T.
    ''' </summary>
    Private ReadOnly DeserializeFast As New FileContentDictionary(Of Object)
    Private ReadOnly TryDeserializeFast As New FileContentDictionary(Of Object)

    <Extension> Public Function TryCronoDeserialize(Of T)(ByVal fi As FileInfo) As T
        ' When fi is Nothing, the comparison yields Nothing rather than True, so execution goes on
        ' to the Try block. The failure there is caught and Nothing is still returned.
        If fi?.ExistsNow = False Then Return Nothing
        Try
            Return CronoDeserialize(Of T)(fi)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <Extension> Public Sub LoadYamlAssembly(ByVal fi As FileInfo)

        Dim th = ReadYamlProperty(fi, "Assembly")
        If th Is Nothing Then Exit Sub

        Dim file As FileInfo = th.TryToFileInfo

        If file Is Nothing Then
            Throw New FileNotFoundException($"Nombre de fichero no reconocido: {th}")
        End If

        If Not file.ExistsNow Then
            Throw New FileNotFoundException($"Fichero no encontrado: {file.FullName}")
        End If

        file.LoadAssembly

    End Sub

    <Extension> Public Function CronoDeserialize(Of T)(ByVal fi As FileInfo) As T
        Return CronoDeserialize(Of T)(fi, Nothing, Nothing)
    End Function

    <Extension> Friend Function CronoDeserialize(Of T)(ByVal fi As FileInfo, Optional context As Context = Nothing, Optional ByVal config As Config = Nothing) As T
        If config Is Nothing Then config = New Config
        ' A config supplied by the caller is modified: its BaseDirectory is always replaced with
        ' the file's folder.
        config.BaseDirectory = fi.Directory.ToGenericPathString
        ' The header's Assembly is loaded before the body is deserialized, so the types it defines
        ' are available by then.
        fi.LoadYamlAssembly
        Return fi.RemoveYamlHeader.CronoDeserialize(Of T)(context, config)
    End Function

    <Extension> Public Sub CronoDeserializeInto(ByVal fi As FileInfo, ByVal instancia As Object)
        ' Unlike CronoDeserialize, this does not load the header assembly or set a base directory.
        fi.RemoveYamlHeader.CronoDeserializeInto(instancia, Nothing)
    End Sub

    ''' <summary>
    ''' Deserializa una instancia de tipo T desde un fichero con formato RenreVo.
    ''' </summary>
    ''' <typeparam name="T">Tipo de retorno de la instancia</typeparam>
    ''' <param name="fi">Fichero con formato RenreVo</param>
    ''' <returns>Instancia tipada</returns>
    <Extension> Public Function CronoDeserializeFast(Of T)(ByVal fi As FileInfo) As T
        Return DeserializeFast.GetOrAdd(fi, Function() fi.CronoDeserialize(Of T))
    End Function

    <Extension> Public Function TryCronoDeserializeFast(Of T)(ByVal fi As FileInfo) As T
        Return TryDeserializeFast.GetOrAdd(fi, Function() fi.TryCronoDeserialize(Of T))
    End Function

    ''' <summary>
    ''' Devuelve el contenido del fichero espeficicado sin el encabezado YAML
    ''' </summary>
    ''' <remarks>
    ''' De existir el encabezado, lo elimina, en caso de no existir devolverá el contenido íntegro del fichero.
    ''' Las reglas son:
    ''' <list type="number">
    '''    <item>
    '''       Se descartarán todas las líneas en blanco al principio que pudiere haber.
    '''    </item>
    '''    <item>
    '''       Si el fichero tiene extensión YAML se considerará su contenido como encabezado
    '''    </item>
    '''    <item>
    '''       Si la primera línea con información es ---, eliminará ésta y todas las líneas hasta encontrar el siguiente --- o el fin del fichero
    '''    </item>
    '''    <item>
    '''       En cualquier otro caso devolverá el contenido íntegro
    '''    </item>
    ''' </list>
    ''' </remarks>
    <Extension> Public Function RemoveYamlHeader(ByVal fi As FileInfo, Optional ByVal replacements As IEnumerable(Of IReplacement) = Nothing) As String
        ' Replacements are applied to the whole text before the header is stripped, so they can
        ' also alter the --- markers. The text comes through the 60-second ReadAllText cache.
        Return fi.ReadAllText(replacements).RemoveYamlHeader
    End Function

    <Extension> Public Function ReadCronoXml(ByVal fi As FileInfo) As ICmlElement
        Return fi.RemoveYamlHeader.ToCronoXml(fi.Directory)
    End Function

    ''' <summary>
    ''' Devuelve el encabezado del fichero como un string
    ''' </summary>
    ''' <param name="fi">Fichero a inspeccionar</param>
    ''' <returns>Encabezado del fichero o nothing de no existir el mismo</returns>
    ''' <remarks>Este parseo no soporta cambios de codificación a nivel de fichero (se realiza para todo el fichero citado)</remarks>
    Private Function YamlHeader(ByVal fi As FileInfo, ByVal encoding As Text.Encoding) As String

        ' This uses the Exists value FileInfo already holds; it does not call Refresh here.
        If Not fi.Exists Then Return Nothing

        Using Lector As New StreamReader(fi.FullName, encoding)

            ' ReadLine returns Nothing for an empty file.
            Dim Linea As String = Lector.ReadLine

            While Linea.IsNullOrEmptyOrSpaces AndAlso Not Lector.EndOfStream
                Linea = Lector.ReadLine
            End While

            If Linea Is Nothing Then
                Return Nothing
            End If

            ' Only the exact extension .yaml makes the leading lines count as a header; .yml does
            ' not.
            If Linea.Trim <> "---" AndAlso fi.Extension <> ".yaml" Then
                Return Nothing
            End If

            Dim Cabecera As New Text.StringBuilder
            ' For a .yaml file with no leading ---, the first non-blank line already belongs to
            ' the header.
            If Linea.Trim = "---" Then
                Linea = Lector.ReadLine
            End If
            ' An unterminated header runs to the end of the file. Example: "---", "a: 1", "---",
            ' "body" gives "a: 1" plus a line break.
            While Linea IsNot Nothing AndAlso Linea.Trim <> "---"
                Cabecera.AppendLine(Linea)
                Linea = Lector.ReadLine
            End While

            ' A header with nothing between two --- lines returns Nothing, the same as having no
            ' header.
            If Cabecera.Length > 0 Then
                Return Cabecera.ToString
            End If

        End Using

        Return Nothing

    End Function

    ''' <summary>
    ''' Devuelve el encabezado del fichero como un string
    ''' </summary>
    ''' <param name="fi">Fichero a inspeccionar</param>
    ''' <returns>Encabezado del fichero en formato YAML o Nothing de no existir el fichero o no tener encabezado</returns>
    <Extension> Public Function YamlHeader(ByVal fi As FileInfo) As String

        ' The encoding is sniffed from the first 500 bytes and then used to read the whole header.
        Return If(fi.Exists, YamlHeader(fi, DetectEncodingFast(fi)), Nothing)

    End Function

    ''' <summary>
    ''' Devuelve el encabezado del fichero analizado como un diccionario de expresiones
    ''' </summary>
    ''' <returns>Diccionario de expresiones que representa el encabezado del fichero (Nothing de no existir éste)</returns>
    <Extension> Public Function CronoXmlHeader(ByVal fi As FileInfo) As ExpressionDictionary

        If Not fi.Exists Then Return Nothing
        Return CronoXmlHeaderFast.GetOrAdd(
            fi,
            Function()
                ' The header is parsed relative to the file's own folder. WriteHeaderProperty and
                ' RemoveHeaderProperty modify the returned dictionary before writing it back.
                Dim Resultado = fi.YamlHeader.ReadExpressionDictionaryHeader(fi.Directory)
                Resultado.BaseDirectory = New GenericPathString(fi.Directory)
                Return Resultado
            End Function
        )

    End Function

    <Extension> Public Function TryCronoXmlHeader(ByVal fi As FileInfo) As ExpressionDictionary
        Return [Try](Function() fi.CronoXmlHeader, Nothing)
    End Function

    ''' <summary>
    ''' Devuelve el encabezado del fichero analizado como un diccionario de expresiones
    ''' </summary>
    ''' <returns>Tipo especificado en el encabezado en cuestión</returns>
    <Extension> Public Function CronoXmlHeader(Of T)(ByVal fi As FileInfo) As T
        Return fi.CronoXmlHeader.ConvertTo(Of T)
    End Function

    Private ReadOnly CronoXmlHeaderFast As New FileContentDictionary(Of ExpressionDictionary)

    <Extension()>
    Public Function TryCronoXmlHeader(Of T)(ByVal fi As FileInfo) As T
        Return [Try](Function() fi.CronoXmlHeader(Of T), Nothing)
    End Function

    <Extension> Public Function ReadHeaderProperty(Of T)(ByVal fi As FileInfo, ByVal name As String) As T
        Dim Cabecera = fi.TryCronoXmlHeader
        If Cabecera Is Nothing Then Return Nothing
        Return Cabecera.GetItem(Of T)(name, fi.Directory.ToString)
    End Function

    <Extension>
    Public Function TryReadHeaderProperty(Of T)(ByVal fi As FileInfo, ByVal name As String) As T
        If Not fi.Exists Then Return Nothing
        Return [Try](Function() fi.ReadHeaderProperty(Of T)(name), Nothing)
    End Function

    ''' <summary>
    ''' Lee una propiedad concreta del fichero en su cabecera yaml
    ''' </summary>
    <Extension> Public Function ReadYamlProperty(ByVal fi As FileInfo, ByVal name As String) As String

        Dim Header = fi.YamlHeader
        For Each Line In Header.Lineas
            ' The text after the first colon is rejoined, so values that contain colons survive.
            ' Example: "Time: 10:30" gives "10:30". Only the first matching line counts, and
            ' indented keys match as well because of Trim.
            Dim sp = Line.Split(":"c)
            If Line.Split(":"c).First.Trim.EsIgualA(name) Then
                Return String.Join(":", sp.Skip(1)).Trim.SinComillas
            End If
        Next
        Return Nothing 'Si no hemos conseguido devolver nada anteriormente.

    End Function

    ''' <summary>
    ''' Devuelve la codificación del fichero o nothing (1252 ascii latin 1).
    ''' </summary>
    ''' <param name="fi">Fichero a inspeccionar</param>
    <Extension> Public Function DetectEncoding(ByVal fi As FileInfo) As System.Text.Encoding
        Return fi.ReadAllBytes.DetectEncoding
    End Function

    ''' <summary>
    ''' Devuelve True si el fichero tiene cabecera bom UTF8.
    ''' </summary>
    ''' <param name="fi">Fichero a inspeccionar</param>
    <Extension> Public Function TieneBom(ByVal fi As FileInfo) As Boolean
        Return fi.ReadAllBytes.HaveBom
    End Function

    ''' <summary>
    ''' Serializa la instancia indicada y guarda el resultado en el fichero.
    ''' </summary>
    ''' <param name="fi">Fichero de salida</param>
    ''' <param name="obj">Objeto a serializar</param>
    ''' <typeparam name="T">Tipo de la instancia de entrada</typeparam>
    <Extension> Public Sub SerializeObject(Of T)(ByVal fi As FileInfo, ByVal obj As T)
        fi.WriteText(obj.CronoSerialize)
    End Sub

    Public Function WindowsCrLf(text As String) As String
        Return String.Join(vbCrLf, text.Lineas).RemoveBom
    End Function

    ''' <summary>
    ''' Escribe en un fichero un contenido dado en modo UTF8
    ''' </summary>
    ''' <param name="fi">Fichero al que se va a escribir</param>
    ''' <param name="text">Texto a escribir</param>
    <Extension> Public Sub WriteText(ByVal fi As FileInfo, ByVal text As String)
        Dim cmd = SessionInformation.Add(Of FileWritedInformation)(New FileWritedInformation(fi))
        ' Encoding.UTF8 writes its preamble, so files written here start with a UTF-8 BOM even
        ' though RemoveBom was applied to the text.
        File.WriteAllText(fi.FullName, WindowsCrLf(text), System.Text.Encoding.UTF8)
        ' Refresh makes Exists and Length reflect the file just written.
        fi.Refresh()
        cmd.Stop()
    End Sub

    ''' <summary>
    ''' Devuelve el texto del fichero aplicando los reemplazos indicados
    ''' </summary>
    ''' <param name="fi">Fichero a leer</param>
    ''' <param name="replacements">Cambios que se van a efectuar previamente</param>
    <Extension> Public Function ReadAllText(ByVal fi As FileInfo, ByVal replacements As IEnumerable(Of IReplacement)) As String
        Return fi.ReadAllText.Replace(replacements)
    End Function

    ''' <summary>
    ''' Devuelve el texto del fichero especificado en modo UTF-8. Acepta UTF-8 BOM y UTF-8.
    ''' </summary>
    ''' <param name="file">Fichero a leer.</param>
    <Extension> Public Function ReadAllText(ByVal [file] As FileInfo) As String
        ' A 60-second expiry is passed to the cache, so repeated reads within that window go
        ' through DicReadAllTextFast.
        Return [file].ReadAllTextFast(TimeSpan.FromSeconds(60))
    End Function

    Private ReadOnly DicReadAllTextFast As New FileContentDictionary(Of String)
    <Extension> Public Function ReadAllTextFast(ByVal [file] As FileInfo, Optional ByVal Expires As TimeSpan? = Nothing) As String
        Return DicReadAllTextFast.GetOrAdd([file], Function() [file].ReadAllBytes.GetString, Expires)
    End Function

    ''' <summary>
    ''' Devuelve True si el fichero tiene la marca de BOM (UTF8)
    ''' </summary>
    <Extension> Public Function HasBOM(ByVal [file] As FileInfo) As Boolean
        Dim Bytes = [file].ReadAllBytes
        Dim Contenido = Text.Encoding.UTF8.GetString(Bytes)
        ' UTF8.GetString keeps a leading EF BB BF as U+FEFF, so the first character shows the
        ' mark. The whole file is read for this check.
        Return Contenido.Length > 0 AndAlso Contenido.Substring(0, 1) = ChrW(&HFEFF)
    End Function

    ''' <summary>
    ''' Devuelve el contenido del fichero como cadena assumiendo codificación UTF-8 o nulo si no existe el fichero
    ''' o se produce una excepción.
    ''' </summary>
    ''' <param name="fi">Fichero a leer</param>
    <Extension> Public Function TryReadAllText(ByVal fi As FileInfo) As String
        Try
            ' Refresh lets this see a file that was created or deleted after the FileInfo was
            ' built. Any read error yields Nothing.
            fi.Refresh()
            If Not fi.Exists Then Return Nothing
            Return fi.ReadAllText
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Devuelve True si el fichero si no contiene caracteres especiales que puedan dar pie a errores.
    ''' </summary>
    <Extension> Public Function IsTextFileWithNormalChars(ByVal fi As FileInfo) As Boolean
        Return fi.ReadAllText.NotNormalCharsCount = 0
    End Function

    ''' <summary>
    ''' Escritura de bytes en el fichero especificado
    ''' </summary>
    ''' <param name="fi">Fichero a escribir.</param>
    ''' <param name="Bytes">Array de bytes a escribir.</param>
    <Extension> Public Sub WriteAllBytes(ByVal fi As FileInfo, ByVal bytes() As Byte)
        System.IO.File.WriteAllBytes(fi.FullName, bytes)
    End Sub

    ''' <summary>
    ''' Lectura de bytes desde el fichero especificado
    ''' </summary>
    ''' <param name="fi">Fichero a leer.</param>
    <Extension> Public Function ReadAllBytes(ByVal fi As FileInfo) As Byte()
        ' Every call records the read in SessionInformation and reads from disk without caching.
        SessionInformation.Add(Of FileReadedInformation)(New FileReadedInformation(fi))
        Return System.IO.File.ReadAllBytes(fi.FullName)
    End Function

    ''' <summary>
    ''' Crea un fichero que contiene el proporcionado
    ''' </summary>
    ''' <param name="fi">Fichero a crear o modificar</param>
    ''' <param name="Content">Contenido del fichero</param>
    ''' <returns>Devuelve true de haber añadido el contenido o False de encontrar el mismo ya en código</returns>
    <Extension> Public Function CreateOrUpdate(ByVal fi As FileInfo, ByVal content As String) As Boolean
        If fi.ExistsNow AndAlso File.ReadAllText(fi.FullName) = content Then Return False
        If fi.Exists Then fi.Delete()
        fi.WriteText(content)
        Return True
    End Function

    ''' <summary>
    ''' Elimina el fichero si existe y lo reporta si se ha indicado el log
    ''' </summary>
    <Extension> Public Sub DeleteIfExists(ByVal fi As FileInfo, Optional ByVal log As SimpleLog = Nothing)
        If ExistsNow(fi) Then
            SessionInformation.Add($"Fichero eliminado: {fi.FullName}")
            fi.Delete()
            If log IsNot Nothing Then
                log.WriteLog($"Eliminado {fi.FullName.EntrecomillaDoble}")
            End If
        End If
        ' After deletion, Refresh makes Exists report False on this instance.
        fi.Refresh()
    End Sub

    <Extension> Public Function ExistsNow(ByVal fi As FileInfo) As Boolean
        ' FileInfo caches Exists from its first access, so Refresh is required to see the current
        ' state.
        fi.Refresh()
        Return fi.Exists
    End Function

    ''' <summary>
    ''' Devuelve el Md5Hash del fichero
    ''' </summary>
    ''' <param name="fi">Fichero a analizar</param>
    <Extension> Public Function Md5Hash(ByVal fi As FileInfo) As String
        ' FileShare.ReadWrite allows hashing while another handle has the file open for writing.
        Using Stream As New FileStream(fi.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Return Stream.Md5Hash
        End Using
    End Function

    <Extension> Public Function ReadProperty(Of T)(ByVal fi As FileInfo, ByVal propertyName As String) As T
        Return fi.ReadAllText.ReadProperty(Of T)(propertyName, New GenericPathString(fi.Directory))
    End Function

    <Extension> Public Function TryReadProperty(Of T)(ByVal fi As FileInfo, ByVal propertyName As String) As T
        Return fi.TryReadAllText.TryReadProperty(Of T)(propertyName, New GenericPathString(fi.Directory))
    End Function

    ''' <summary>
    ''' The parameter is named File, so File inside this method is the FileInfo and not
    ''' System.IO.File. Any read or check failure yields False.
    ''' </summary>
    <Extension> Public Function IsSqlSigned(ByVal File As FileInfo) As Boolean
        Try
            Return File.ReadAllText.IsSqlSigned
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Devuelve el nombre de fichero sin extensión
    ''' </summary>
    <Extension> Public Function NameWithoutExtension(ByVal fi As FileInfo) As String
        Return Path.GetFileNameWithoutExtension(fi.FullName)
    End Function

    ''' <summary>
    ''' Devuelve la versión del ensamblado o Nothing si no aplica (caso de que no sea un exe o dll)
    ''' </summary>
    ''' <seealso cref="System.Diagnostics.FileVersionInfo.FileVersion"/>
    <Extension> Public Function FileVersion(ByVal [file] As FileInfo) As String
        ' Only the lowercase extensions .dll and .exe are checked.
        If [file].Extension = ".dll" Or [file].Extension = ".exe" Then
            Return FileVersionInfo.GetVersionInfo([file].FullName).FileVersion
        Else
            Return Nothing
        End If

    End Function

    <Extension> Public Function ModificationDate(ByVal [file] As FileInfo) As DateTime
        Return System.IO.File.GetLastWriteTime([file].FullName)
    End Function

    ''' <summary>
    ''' Devuelve la longitud en Mb de un fichero
    ''' </summary>
    <Extension> Public Function Mb(ByVal [file] As FileInfo) As Double
        ' File here is the parameter [file] (names are not case-sensitive), not System.IO.File. A
        ' missing file gives 0. Example: 1,572,864 bytes / 1,048,576 = 1.5.
        Return If(File.ExistsNow, CDbl(File.Length / 1048576).Round(1), 0)
    End Function

    <Extension> Public Function Hidden(ByVal [file] As FileInfo) As Boolean
        Return ([file].Attributes And FileAttributes.Hidden) > 0
    End Function

    ''' <summary>
    ''' Comprueba que el fichero existe y es idéntico. En caso de no existir el fichero o no ser idéntico el assert falla.
    ''' </summary>
    ''' <param name="fi">Fichero a comparar</param>
    ''' <param name="text">Texto del que debe coincidir el fichero</param>
    ''' <param name="AcceptChanges">Actualiza el directorio de control si se indica.</param>
    <Extension> Public Sub AssertIsEqual(ByVal fi As FileInfo, ByVal text As String, Optional ByVal AcceptChanges As Boolean = False)

        'Controles previos
        CreateOrUpdate(TempFilename(fi), text)
        ' Text here is the parameter text, not the System.Text namespace. The temporary file has
        ' already been written when this length check throws.
        If Text.Lineas.Select(Function(Line) Line.Length).Max > 1500 Then Throw New CronoException("El texto es demasiado largo para que resulte útil la validación.")

        'Escritura del fichero de salida a disco duro para validación
        If Not fi.ExistsNow Then
            fi.WriteText(text)
        Else
            ' Accepting changes when the control file and the expected text already match is
            ' rejected.
            If AcceptChanges And fi.ReadAllText = TempFilename(fi).ReadAllText Then
                Throw New NotImplementedException("No se deben aceptar cambios si no los hay")
            ElseIf AcceptChanges Then
                fi.CreateOrUpdate(text)
            End If
        End If

        If fi.ReadAllText <> TempFilename(fi).ReadAllText Then
            Throw New CronoException($"Los ficheros no son idénticos ({fi.Name})")
        End If

    End Sub

    <Extension> Friend Function TempFilename(ByVal fi As FileInfo) As FileInfo
        ' Example: "a.sql" maps to "a.tmp.sql" in the same folder.
        Return fi.Directory.Combine(fi.NameWithoutExtension & ".tmp" & fi.Extension)
    End Function

    <Extension> Public Function RelativePathFrom(ByVal [file] As FileInfo, ByVal dir As DirectoryInfo) As String
        Return dir.RelativePath([file])
    End Function

    ''' <summary>
    ''' Carga el assembly desde el fichero sin comprobar extensiones ni nada
    ''' </summary>
    ''' <param name="assembly">Fichero .DLL</param>
    <Extension> Public Sub LoadAssembly(ByVal assembly As FileInfo)

        ' The check compares the full assembly name, so a different file with the same identity is
        ' not loaded again.
        If assembly.IsAssemblyLoaded Then Exit Sub

        System.Reflection.Assembly.LoadFrom(assembly.FullName)
        'Como hemos cargado un ensamblado debemos informar de los nuevos tipos que contiene el mismo
        CurrentDomain.InitMemorizers()

    End Sub

    ''' <summary>
    ''' Devuelve el nombre del ensamblado contenido en el fichero, debe existir el fichero.
    ''' </summary>
    ''' <param name="assembly">Fichero .DLL</param>
    <Extension> Public Function GetAssemblyName(ByVal assembly As FileInfo) As AssemblyName

        If Not assembly.ExistsNow Then
            Throw New FileNotFoundException($"El fichero no existe: {assembly}")
        End If

        Try
            ' Files that are not assemblies make GetAssemblyName throw. That error is reported as
            ' a CronoException.
            Return System.Reflection.AssemblyName.GetAssemblyName(assembly.ToString)
        Catch ex As Exception
            Throw New CronoException($"El ensamblado no tiene el formato correcto ({assembly})")
        End Try

    End Function

    ''' <summary>
    ''' Devuelve True si el ensamblado contenido en el fichero ya está cargado, debe existir el fichero.
    ''' </summary>
    ''' <param name="assembly">Fichero .DLL</param>
    <Extension> Public Function IsAssemblyLoaded(ByVal assembly As FileInfo) As Boolean

        Dim AssemblyName = assembly.GetAssemblyName
        ' The full display names are compared, so the version and public key token must also
        ' match.
        Return CurrentDomain.LoadedAssemblies.Where(Function(x) x.GetName().ToString = AssemblyName.ToString).IsNotEmpty

    End Function

    ''' <summary>
    ''' Devuelve la codificación del fichero estimando mediante un primer bloque de datos de tamaño 500 bytes.
    ''' La primera modificación se realizó el 18 de septiembre de 2019.
    ''' </summary>
    ''' <param name="FI">Fichero a inspeccionar</param>
    ''' <returns>Codificación (UTF8, ASCII o BigEndianUnicode)</returns>
    ''' <remarks>Este parseo no soporta cambios de codificación a nivel de fichero (se realiza para todo el fichero citado)</remarks>
    <Extension> Public Function DetectEncodingFast(ByVal fi As FileInfo) As System.Text.Encoding
        Using Stream As New FileStream(fi.FullName, FileMode.Open, FileAccess.Read)
            ' Files shorter than 500 bytes yield a shorter array.
            Return New BinaryReader(Stream).ReadBytes(500).DetectEncoding
        End Using
    End Function

    ''' <summary>
    ''' Devuelve el resultado del parseo del documento XML del fichero
    ''' </summary>
    <Extension> Public Function ToXDocument(ByVal fi As FileInfo) As XDocument
        Return Xml.Linq.XDocument.Load(fi.FullName)
    End Function

    ''' <summary>
    ''' Devuelve el nombre de fichero en su formato real
    ''' </summary>
    <Extension> Public Function DiskName(ByVal file As FileInfo) As String
        Return file.DiskFileInfo.Name
    End Function

    ''' <summary>
    ''' Devuelve el fichero con el nombre tal y como figura en disco, o el mismo fichero si no existe.
    ''' </summary>
    ''' <param name="file">Fichero a comprobar</param>
    <Extension> Public Function DiskFileInfo(ByVal file As FileInfo) As FileInfo

        If Not file.Exists Then Return file

        ' Single throws if the name matches no entry or more than one entry.
        Return DirectCast(file.Directory.DiskDirectoryInfo.GetFileSystemInfos(file.Name).Single, FileInfo)

    End Function

    ''' <summary>
    ''' Escritura de contenido en fichero ajustando el "soft return" en formato win32.
    ''' </summary>
    <Extension> Public Sub WriteContent(ByVal fi As FileInfo, ByVal content As String)

        ' The existing raw header text is kept as is, and only the body is replaced.
        Dim Header As String = fi.YamlHeader
        fi.WriteText(Header, content)

    End Sub

    ''' <summary>
    ''' Actualiza el encabezado SIN tocar el resto del fichero. Puede crear el fichero y su ruta si no existe.
    ''' </summary>
    <Extension> Public Sub WriteHeader(ByVal fi As FileInfo, ByVal header As ExpressionDictionary)
        If fi.Exists Then
            fi.WriteText(header, fi.RemoveYamlHeader)
        Else
            fi.WriteText(header, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Crea un fichero y devuelve su FileInfo. Lanza excepción si el fichero existía previamente
    ''' </summary>
    <Extension>
    Public Function CreateFile(Fi As FileInfo) As FileInfo
        ' The directory is created before the file, since writing needs it to exist.
        If fi.ExistsNow Then Throw New NotExpectedException("El fichero ya existe.")
        fi.Directory.CreateIfNotExists
        Return fi.CreateIfNotExists
    End Function

    ''' <summary>
    ''' Crea si no existe el fichero y devuelve su FileInfo
    ''' </summary>
    <Extension>
    Public Function CreateIfNotExists(Fi As FileInfo) As FileInfo
        If Not fi.ExistsNow Then fi.WriteText(String.Empty)
        Return fi
    End Function

    ''' <summary>
    ''' SOLO actualiza o crea la propiedad sin tocar el resto del fichero (cabecera o cuerpo)
    ''' </summary>
    ''' <param name="name">Nombre de la propiedad</param>
    ''' <param name="value">Valor de asignación</param>
    <Extension> Public Sub WriteHeaderProperty(Of T)(ByVal fi As FileInfo, ByVal name As String, ByVal value As T)
        Dim Header = fi.CronoXmlHeader
        Header.SetItemOrNull(name, value)
        fi.WriteHeader(Header)
    End Sub

    <Extension> Public Sub RemoveHeaderProperty(ByVal fi As FileInfo, ByVal name As String)
        Dim Header = fi.CronoXmlHeader
        Header.RemoveIfExists(name)
        fi.WriteHeader(Header)
    End Sub

    ''' <summary>
    ''' Devuelve el nombre completo del fichero en sistemas Windows sin la letra de unidad
    ''' </summary>
    <Extension> Public Function FullNameWithoutUnitDrive(ByVal fi As FileInfo) As String
        ' Example: "C:\a.txt" gives ":\a.txt", and UnitDrive gives "C".
        Return fi.FullName.Substring(1)
    End Function

    <Extension> Public Function UnitDrive(ByVal fi As FileInfo) As String
        Return fi.FullName.Left(1)
    End Function

    <Extension> Private Sub WriteText(ByVal fi As FileInfo, ByVal header As ExpressionDictionary, ByVal content As String)
        ' WriteText(header As String) adds the --- lines itself, so only the assignments are passed
        ' (CronoXmlHeader(Of T) would add a second pair and leave the header empty when read).
        fi.WriteText(New SdlSerializer(header).SerializeProperties, content)
        fi.Refresh()
    End Sub

    ''' <summary>
    ''' Escribe en el fichero el encabezado YAML indicado seguido del contenido
    ''' </summary>
    ''' <param name="fi">Fichero a escribir</param>
    <Extension> Friend Sub WriteText(ByVal fi As FileInfo, ByVal header As String, ByVal content As String)

        Dim text As New System.Text.StringBuilder

        ' Layout: "---", header, "---", a blank line, then the content with leading whitespace
        ' removed. WriteText turns every break into CRLF.
        If Not header.IsNullOrEmpty Then
            text.AppendLine("---")
            text.AppendLine(header.TrimAllWhitespace)
            text.AppendLine("---")
            text.AppendLine()
        End If

        If Not content.IsNullOrEmpty Then
            text.Append(content.TrimStartWhitespaces)
        End If

        fi.WriteText(text.ToString)

    End Sub

    Private ReadOnly DicReadContentWithoutYaml As New FileContentDictionary(Of String)
    ''' <summary>
    ''' ReadContentWithoutYaml almacenando los resultados en una caché.
    ''' </summary>
    <Extension> Public Function ReadContentWithoutYamlFast(ByVal [file] As FileInfo) As String
        ' Unlike RemoveYamlHeader, the result is trimmed and cached.
        Return DicReadContentWithoutYaml.GetOrAdd([file], Function() [file].RemoveYamlHeader.TrimAllWhitespace)
    End Function

    Private ReadOnly DicTryReadAllTextFast As New FileContentDictionary(Of String)
    ''' <summary>
    ''' TryReadAllText almacenando los resultados en una caché.
    ''' </summary>
    <Extension> Public Function TryReadAllTextFast(ByVal [file] As FileInfo) As String
        Return DicTryReadAllTextFast.GetOrAdd([file], Function() [file].TryReadAllText())
    End Function

    <Extension> Friend Function Instructions(ByVal fi As FileInfo, ByVal config As Config) As IEnumerable(Of IInstruccion)
        ' A new Context is used for each call, so no parse state is shared between files.
        Dim Contexto As New Context
        Return Contexto.DoParse(Of IInstruccion)(fi, config).Items
    End Function

    <Extension> Public Function ReadXDocument(ByVal [file] As FileInfo) As XDocument
        Return Xml.Linq.XDocument.Load([file].FullName)
    End Function

    <Extension> Public Function FullNiceName(ByVal item As FileInfo) As String
        ' The trailing backslash is trimmed so that a root folder such as "C:\" does not produce a
        ' doubled separator.
        Dim Directorio As String = item.Directory.FullNiceName.TrimEnd(CChar("\"))
        Return $"{Directorio}\{item.Name}"
    End Function

    <Extension> Public Function IsContained(ByVal [file] As FileInfo, ByVal dir As DirectoryInfo) As Boolean
        Return [file].Directory.IsContained(dir)
    End Function

    ''' <summary>
    ''' Devuelve true los ficheros situados en directorios especiales como DEPLOY, EXTERNOS o ZOMBIS
    ''' </summary>
    Public Function IsInSpecialDirectory(ByVal [file] As FileInfo) As Boolean
        Return [file].Directory.IsInSpecialDirectory
    End Function

    ''' <summary>
    ''' Lee el fichero y devuelve el objeto inicializado o fijado por defecto. Hace acopio de excepciones de disco o de parseo
    ''' </summary>
    ''' <typeparam name="T">Tipo del objeto a devolver</typeparam>
    ''' <param name="file">Fichero a analizar</param>
    <Extension> Public Function TryReadObject(Of T)(ByVal [file] As FileInfo) As T
        Dim Resultado = [Try](Of T)(Function() [file].ReadObject(Of T), Nothing)
        ' A failed read or a Nothing result is replaced by a fresh instance of T created with
        ' Create.
        If Resultado Is Nothing Then Return CType(ExtensionesDeType.Create(GetType(T), Nothing), T)
        Return Resultado
    End Function

    ''' <summary>
    ''' Lee el fichero y devuelve el objeto inicializado o fijado por defecto
    ''' </summary>
    ''' <typeparam name="T">Tipo del objeto a devolver</typeparam>
    ''' <param name="file">Fichero a analizar</param>
    <Extension> Public Function ReadObject(Of T)(ByVal [file] As FileInfo) As T

        Dim Instance = ExtensionesDeType.Create(GetType(T))
        ' For a missing file CronoXmlHeader returns Nothing and the loop throws. TryReadObject
        ' relies on catching that.
        Dim ListaPropiedades As ExpressionDictionary = [file].CronoXmlHeader

        For Each Item In ListaPropiedades.Keys

            Dim Propiedad = GetType(T).GetPropertyByName(Item)
            ' Header keys without a matching writable property are ignored.
            If Propiedad?.SetMethod Is Nothing Then Continue For
            Dim Valor = CreateFrom(Propiedad.PropertyType, ListaPropiedades(Item))
            Propiedad.SetValue(Instance, Valor)

        Next

        Return CType(Instance, T)

    End Function

    <Extension> Public Function ReadObject(Of T)(ByVal [file] As FileInfo, ByVal obj As T) As Object

        Dim Instance = ExtensionesDeType.Create(GetType(T))
        Dim ListaPropiedades As ExpressionDictionary = [file].CronoXmlHeader

        For Each Item In ListaPropiedades.Keys

            Dim Propiedad = GetType(T).GetPropertyByName(Item)
            If Propiedad Is Nothing Then Continue For
            Dim Valor = CreateFrom(Propiedad.PropertyType, ListaPropiedades(Item))
            Propiedad.SetValue(Instance, Valor)

        Next

        Return Instance

    End Function

    ''' <summary>
    ''' Saves the object without writing null values, compatible with CronoDeserialize in memory and with a chance to serialize it again
    ''' </summary>
    ''' <typeparam name="T">Tipo del objeto a almacenar</typeparam>
    ''' <param name="file">Fichero a escribir</param>
    ''' <param name="item">Instancia</param>
    <Extension> Public Sub SaveObjectSkippingNulls(Of T)(ByVal [file] As FileInfo, ByVal item As T)
        SaveObject(Of T)([file], item, True)
    End Sub

    ''' <summary>
    ''' Should be deprecated in favor of SaveObjectSkippingNulls, because you can run again the DSL compiler with SaveObjectSkippingNulls results.
    ''' </summary>
    ''' <typeparam name="T">Tipo del objeto a almacenar</typeparam>
    ''' <param name="file">Fichero a escribir</param>
    ''' <param name="item">Instancia</param>
    <Extension> Public Sub SaveObject(Of T)(ByVal [file] As FileInfo, ByVal item As T)
        SaveObject(Of T)([file], item, False)
    End Sub

    ''' <summary>The folder a file is published from: the nearest one, upwards, holding a directory.config; its own folder otherwise.</summary>
    <Extension> Public Function WebDirectory(ByVal [file] As FileInfo) As DirectoryInfo
        Dim dir = [file].Directory
        Do While dir IsNot Nothing
            If IO.File.Exists(IO.Path.Combine(dir.FullName, CoreModule.DirectoryConfigMark)) Then Return dir
            dir = dir.Parent
        Loop
        Return [file].Directory
    End Function

    ''' <summary>The first "# " heading of a markdown file (after its header); the file name without extension when it has none.</summary>
    <Extension> Public Function MarkdownTitle(ByVal [file] As FileInfo) As String
        Dim title = [file].ReadAllText.RemoveYamlHeader.Lineas.Select(Function(l) l.Trim).FirstOrDefault(Function(l) l.StartsWith("# "))
        If title Is Nothing Then Return IO.Path.GetFileNameWithoutExtension([file].Name)
        Return title.Substring(2).Trim
    End Function

    Private Sub SaveObject(Of T)(ByVal [file] As FileInfo, ByVal item As T, ByVal skipNulls As Boolean)

        ' When there is no header, a new dictionary is started. Keys that are not properties of
        ' the type are kept.
        Dim ListaPropiedades = [file].CronoXmlHeader.IfIsNull(New ExpressionDictionary)
        ' SerializationType can name a different type whose properties are written instead of T's.
        Dim Tipo = GetType(T).SerializationType
        If Tipo Is Nothing Then Tipo = GetType(T)

        For Each Propiedad In Tipo.GetSerializableProperties

            Dim Value = Propiedad.GetValue(item)
            Value = Propiedad.ConvertValueForSerializeAsString(Value)
            ' With skipNulls a null value removes the key. Otherwise the key is written with a
            ' null value.
            If skipNulls AndAlso Value Is Nothing Then
                ListaPropiedades.RemoveIfExists(Propiedad.Name)
            Else
                ListaPropiedades.SetItemOrNull(Propiedad.Name, Value)
            End If

        Next

        ' Only the header is rewritten; the body of the file is kept.
        [file].WriteHeader(ListaPropiedades)

    End Sub

    <Extension> Public Function GetOnce(Of T)(ByVal [file] As FileInfo, ByVal action As Func(Of T)) As T
        ' Each T has its own FileMemorizer, so the same file can cache one value per type.
        Return FileMemorizer(Of T).GetOrAdd([file], action)
    End Function

    ''' <summary>
    ''' Reads file info and parses cronoxml.
    ''' </summary>
    ''' <param name="file">File to read</param>
    <Extension> Public Function ToCronoXml(ByVal [file] As FileInfo) As ICmlElement
        ' Unlike ReadCronoXml, no base directory is passed, and the content is the trimmed cached
        ' text.
        Return [file].ReadContentWithoutYamlFast.ToCronoXml(CType(Nothing, GenericPathString))
    End Function

    <Extension> Public Function RouteString(ByVal [file] As FileInfo) As String

        Dim Result = [file].TryReadHeaderProperty(Of String)("Route")

        ' The Route header wins. Otherwise the route is the sibling .html file's path relative to
        ' WebDirectory, with backslashes turned into forward slashes.
        If Result Is Nothing AndAlso [file].Exists Then
            Dim HtmlFile = [file].Directory.Combine([file].NameWithoutExtension & ".html")
            Result = [file].WebDirectory.RelativePath(HtmlFile).ReplaceWindowsSlashesForWebSlashes
        End If

        Return Result

    End Function

    <Extension> Public Function CopyToDirectory(ByVal [fichero] As FileInfo, ByVal [carpeta] As DirectoryInfo) As FileInfo
        Return [CopyToFile]([fichero], [carpeta].Combine([fichero].Name))
    End Function

    <Extension> Public Function CopyToFile(ByVal [fichero] As FileInfo, ByVal target As FileInfo) As FileInfo

        target.Directory.CreateIfNotExists
        ' The target is deleted first because CopyTo without overwrite throws when the target
        ' exists.
        target.DeleteIfExists
        Dim Result = [fichero].CopyTo(target.ToString)
        ' Refresh makes target report the copied file.
        target.Refresh()
        Return Result

    End Function

    <Extension> Public Iterator Function AllRecursive(Of T)(ByVal lista As IEnumerable(Of T), ByVal childFunction As [Delegate]) As IEnumerable(Of T)

        For Each Item In lista.EmptyIfNull
            Yield Item
            ' Children come from a DynamicInvoke call for each item and must cast to T. Nothing
            ' marks a leaf. The graph must be acyclic, since a cycle recurses without end.
            Dim ChildCollection = DirectCast(childFunction.DynamicInvoke(Item), IEnumerable)
            If ChildCollection Is Nothing Then Continue For
            ' Children are copied into a list before recursing, so a cast failure surfaces before
            ' any child is yielded.
            Dim Casted = New List(Of T)(ChildCollection.Cast(Of T))
            ' The order is depth-first: each item is yielded before its descendants.
            For Each SubItem In Casted.AllRecursive(childFunction)
                Yield SubItem
            Next
        Next

    End Function

End Module
