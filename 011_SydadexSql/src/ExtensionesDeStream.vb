''' <summary>
''' Stream helpers for GZip compression into URL-safe Base64 text, decompression back to UTF-8 text,
''' plain text reading and hex digests. Zip and ReadString rewind to the start and then restore the
''' caller's position. UnZipToStream and the hash functions read from the current position. The hash
''' wrappers share StringHash and ComputeHash, which take the algorithm type as a generic parameter.
''' </summary>
Public Module ExtensionesDeStream

    ''' <summary>
    ''' Comprime un stream con GZip y lo exporta en Base64.
    ''' </summary>
    ''' <remarks>
    ''' La técnica para comprimir fué sacada desde: http://stackoverflow.com/questions/2265594/gzipstream-in-vb-net-for-compressing-stuff#2265633
    ''' Las conversiones se pueden demostrar desde: https://rextester.com/VMP46204
    ''' </remarks>
    <Runtime.CompilerServices.Extension>
    Public Function Zip(ByVal input As IO.Stream) As String
        ' Preparar stream de entrada para leer el contenido
        Dim tmpCurrentPosition = input.Position
        ' Rewinding means the whole stream is compressed, wherever the caller left its position.
        input.Position = 0

        '1) Comprimir 
        Using tmpMemoryStream As New IO.MemoryStream

            ' The GZip stream must be disposed before the buffer is read, so that its final block
            ' and footer are written. Disposing it also closes the memory stream, and ToArray
            ' still works on a closed memory stream.
            Using zipStream As New IO.Compression.GZipStream(tmpMemoryStream, IO.Compression.CompressionMode.Compress)
                input.CopyTo(zipStream)
            End Using

            'Luego de comprimir, restaurar el stream de entrada
            input.Position = tmpCurrentPosition

            '2) Exportar a Base64, para que sea texto legible
            Return EncodeBase64(tmpMemoryStream)
        End Using
    End Function

    Public Function EncodeBase64(ByVal content() As Byte) As String
        ' Maps the output to the URL-safe Base64 alphabet and drops the padding. For example, one
        ' input byte encodes as four characters ending in "==", and the result keeps only the
        ' first two.
        Return Convert.ToBase64String(content) _
                        .Replace("+", "-").Replace("/", "_").Replace("=", "") 'Eliminar saltos de páginas y otros rompeparámetros
    End Function

    Public Function EncodeBase64(ByVal stream As IO.MemoryStream) As String
        Return EncodeBase64(stream.ToArray)
    End Function

    Friend Function UnZipToStream(ByVal input As IO.Stream) As IO.MemoryStream
        ' Reads compressed data from the input's current position, and disposing the GZip stream
        ' also closes the input. The result is left positioned at its end, which GetString ignores
        ' because it uses ToArray.
        Using zipStream As New IO.Compression.GZipStream(input, IO.Compression.CompressionMode.Decompress)
            Dim resultStream As New IO.MemoryStream
            zipStream.CopyTo(resultStream)
            Return resultStream
        End Using
    End Function

    ''' <summary>
    ''' Descomprime un stream tipo GZip y retorna el texto del contenido.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function UnZip(ByVal input As IO.MemoryStream) As String
        Return UnZipToStream(input).GetString
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetString(ByVal stream As IO.MemoryStream) As String
        Return Text.Encoding.UTF8.GetString(stream.ToArray)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ReadString(ByVal stream As IO.Stream) As String
        Dim initialPos = stream.Position
        stream.Position = 0
        ' The final True leaves the stream open after the reader is disposed, and any byte order
        ' mark found takes precedence over the UTF-8 default.
        Using reader As New IO.StreamReader(stream, Text.Encoding.UTF8, True, 1024, True)
            Dim output = reader.ReadToEnd
            stream.Position = initialPos
            Return output
        End Using
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Md5Hash(ByVal stream As IO.Stream) As String
        Return StringHash(Of Security.Cryptography.MD5CryptoServiceProvider)(stream)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ComputeMd5(ByVal stream As IO.Stream) As Byte()
        Return ComputeHash(Of Security.Cryptography.MD5CryptoServiceProvider)(stream)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Sha1Hash(ByVal stream As IO.Stream) As String
        Return StringHash(Of Security.Cryptography.SHA1CryptoServiceProvider)(stream)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Sha256Hash(ByVal stream As IO.Stream) As String
        Return StringHash(Of Security.Cryptography.SHA256CryptoServiceProvider)(stream)
    End Function

    Private Function StringHash(Of T)(ByVal stream As IO.Stream) As String
        Dim hash() As Byte = ComputeHash(Of T)(stream)

        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To hash.Length - 1
            sb.Append(hash(i).ToString("x2"))
        Next
        ' Each byte becomes two lowercase hex digits, and the whole string is then upper-cased;
        ' for example, byte 171 gives "ab" and then "AB".
        Return sb.ToString.ToUpper
    End Function

    Private Function ComputeHash(Of T)(ByVal stream As IO.Stream) As Byte()
        ' The algorithm instance is disposed after hashing. ComputeHash consumes the stream from
        ' its current position to the end without rewinding it.
        Using algorithm As Security.Cryptography.HashAlgorithm = InvokeConstructor(GetType(T))
            Return algorithm.ComputeHash(stream)
        End Using
    End Function

End Module
