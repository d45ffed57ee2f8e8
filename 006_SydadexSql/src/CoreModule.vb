''' <summary>
''' Holds shared helpers. Two Try forms run a delegate and swallow any exception. There are fixed
''' alphabets, plus character sets that are built lazily on first read and cached from then on.
''' NormalChars is built on top of Base62Chars, so reading it forces the Base62 set to be created as
''' well. AsyncTry hands the same exception-swallowing call to the thread pool.
''' </summary>
Public Module CoreModule

    Public Const DirectoryConfigMark = "directory.config"
    Public FilesReadedFastCount As Integer = 0
    Public FilesRereadedCount As Integer = 0

    ''' <summary>
    ''' Any exception is discarded and defaultValue comes back instead, so a failure looks the same
    ''' as an action that returned that value.
    ''' </summary>
    Public Function [Try](Of T)(ByVal action As Func(Of T), Optional ByVal defaultValue As T = Nothing) As T
        Try
            Return action.Invoke()
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    Public Sub [Try](ByVal action As Action)
        Try
            action.Invoke()
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetEnumValues(Of T)() As IEnumerable(Of T)
        Return GetType(T).GetEnumValues
    End Function

    Public ReadOnly Property HexDigits As String
        Get
            Return "0123456789abcdef"
        End Get
    End Property

    Public ReadOnly Property Digits As String
        Get
            Return "0123456789"
        End Get
    End Property

    Public ReadOnly Property EnglishLetters As String
        Get
            Return "abcdefghijklmnopqrstuvwxyz"
        End Get
    End Property

    Public ReadOnly Property SpanishLetters As String
        Get
            Return EnglishLetters & "ñçáéíóúàèò"
        End Get
    End Property

    ''' <summary>
    ''' The set holds the letters a-z, the letters A-Z and the digits 0-9, 62 characters in all.
    ''' </summary>
    Private ReadOnly _Base62Chars As New Lazy(Of HashSet(Of Char))(Function()
                                                                       Return New HashSet(Of Char)(EnglishLetters & EnglishLetters.ToUpper() & Digits)
                                                                   End Function
    )
    Public ReadOnly Property Base62Chars() As HashSet(Of Char)
        Get
            Return _Base62Chars.Value
        End Get
    End Property

    Public ReadOnly Property Base32() As String
        Get
            Return "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567"
        End Get
    End Property

    ''' <summary>
    ''' Characters are ordered digits first, then upper case, then lower case, so index 10 is 'A'
    ''' and index 36 is 'a'.
    ''' </summary>
    Public ReadOnly Property Base62() As String
        Get
            Return "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz"
        End Get
    End Property

    Private ReadOnly _NormalChars As New Lazy(Of HashSet(Of Char))(AddressOf CreateNormalChars)
    Public ReadOnly Property NormalChars As HashSet(Of Char)
        Get
            Return _NormalChars.Value
        End Get
    End Property

    Private Function CreateNormalChars() As HashSet(Of Char)
        Dim lista As New HashSet(Of Char)
        ' The string vbCrLf & vbTab adds carriage return, line feed and tab as three separate
        ' characters.
        lista.AddRange(vbCrLf & vbTab)
        lista.Add(" "c)
        lista.AddRange(Base62Chars)
        lista.AddRange("ñÑçÇ")
        lista.AddRange("¿?¡!()[]{}<>")
        lista.AddRange("´`áéíóúÁÉÍÓÚàèìòùÀÈÌÒÙäëïöüÄËÏÖÜâãåêîôõûÿÂÃÅÊÎÔÕÛŸ")
        lista.AddRange("^=+-*/")
        ' Some characters also appear in other groups, such as '/', the quote marks and 'ï'. The
        ' HashSet keeps a single copy of each.
        lista.AddRange(":,;._@|'""#€$%&/\ºª·~")
        lista.AddRange("ï¬")
        lista.AddRange("""'’«»")
        Return lista
    End Function

    Private ReadOnly _InvalidChars As New Lazy(Of HashSet(Of Char))(AddressOf CreateInvalidChars)
    Public ReadOnly Property InvalidChars() As HashSet(Of Char)
        Get
            Return _InvalidChars.Value
        End Get
    End Property

    Private Function CreateInvalidChars() As HashSet(Of Char)
        ' Turns every integer from the range into a character with ChrW. It then keeps only the
        ' characters that IsLowChar or IsVeryHighChar accepts.
        Dim texto As String = (65536).Range(0).Select(Function(i) ChrW(i)).Concat
        Dim text As String = texto.Where(Function(c) CBool(c.IsLowChar()) Or c.IsVeryHighChar()).Concat
        Return New HashSet(Of Char)(text.ToCharArray)
    End Function

#Region "Asíncronas"

    ''' <summary>
    ''' This is an Async Sub, so callers cannot await it or observe when it completes. Exceptions
    ''' are already swallowed by Try inside the task.
    ''' </summary>
    Public Async Sub AsyncTry(ByVal action As Action)
        Await Task.Run(Sub() [Try](action))
    End Sub

#End Region

End Module
