' Encrypts and decrypts strings with TripleDES, deriving key and IV from a password, or from a
' built-in default when the password is Nothing. The string entry points convert through UTF-8 and
' Base64 and delegate to the byte-level Encrypt and Decrypt. Each of those builds a fresh
' algorithm through SymmetricKey and runs a CryptoStream over a MemoryStream, so matching
' passwords on both sides yield the same key and IV.
Option Strict On
Option Explicit On

Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Public MustInherit Class Encryption
    Implements IStatic

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Separate salts give the key and the IV two distinct MD5 digests from one password. A
    ''' standard MD5 digest is 16 bytes, so Take(16) keeps all of it as the key and Take(8) keeps
    ''' half for the 8-byte TripleDES IV.
    ''' </summary>
    Friend Shared Function SymmetricKey(password As String) As TripleDES
        Dim key As Byte()
        Dim iv As Byte()
        If password Is Nothing Then
            ' Placeholder default key and IV.
            key = New Byte() {&H3D, &H40, &H1E, &H64, &HEA, &H84, &HD0, &HC7, &HD7, &HB2, &HFE, &HF3, &H72, &H74, &H2F, &H03}
            iv = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}
        Else
            Dim keySalt = "7icuzyww"
            Dim ivSalt = "cqyengh6"
            key = $"{keySalt}{password}".MD5().HexToByteArray().Take(16).ToArray()
            iv = $"{ivSalt}{password}".MD5().HexToByteArray().Take(8).ToArray()
        End If
        Dim algorithm = TripleDES.Create()
        algorithm.Key = key
        algorithm.IV = iv
        Return algorithm
    End Function

    Friend Shared Function SymmetricKey() As TripleDES
        Return SymmetricKey(Nothing)
    End Function

    Private Shared Function Encrypt(message As Byte(), password As String) As Byte()
        Dim ms As New MemoryStream()
        Dim algorithm = SymmetricKey(password)
        Dim cs As New CryptoStream(ms, algorithm.CreateEncryptor(), CryptoStreamMode.Write)
        cs.Write(message, 0, message.Length)
        ' FlushFinalBlock writes the padded last block; without it the returned array would lack
        ' the final bytes.
        cs.FlushFinalBlock()
        Return ms.ToArray()
    End Function

    Private Shared Function Decrypt(encriptado As Byte(), password As String) As Byte()
        Dim ms As New MemoryStream(encriptado)
        Dim algorithm = SymmetricKey(password)
        Dim cs As New CryptoStream(ms, algorithm.CreateDecryptor(), CryptoStreamMode.Read)
        Dim ms2 As New MemoryStream()
        ' VB array bounds are inclusive, so this buffer holds 1001 bytes. The loop copies chunks
        ' until Read returns 0.
        Dim buffer As Byte() = New Byte(1000) {}
        Dim readed = 1
        While readed > 0
            readed = cs.Read(buffer, 0, buffer.Length)
            If readed > 0 Then
                ms2.Write(buffer, 0, readed)
            End If
        End While
        Return ms2.ToArray()
    End Function

    Public Shared Function EncryptBytes(texto As String, password As String) As Byte()
        Return Encrypt(New UTF8Encoding().GetBytes(texto.EmptyIfNull()), password)
    End Function

    Public Shared Function Encrypt(texto As String, password As String) As String
        ' Empty or Nothing input short-circuits to an empty string without encrypting, and Decrypt
        ' maps empty input back to empty.
        If texto.IsNullOrEmpty() Then Return String.Empty
        Return Convert.ToBase64String(EncryptBytes(texto, password))
    End Function

    Public Shared Function Decrypt(texto As String, password As String) As String
        If texto.IsNullOrEmpty() Then Return String.Empty
        Dim encoding As New UTF8Encoding()
        Dim bytes As Byte() = texto.DecodeBytesBase64()
        Dim resultado As Byte()
        ' A CryptographicException from decryption, such as a padding failure under a wrong key,
        ' surfaces as BadPasswordException, and the original exception is discarded.
        Try
            resultado = Decrypt(bytes, password)
        Catch ex As CryptographicException
            Throw New BadPasswordException
        End Try
        ' Trim strips leading and trailing whitespace, so such whitespace in the original text
        ' does not survive a round trip.
        Return encoding.GetString(resultado).Trim()
    End Function

End Class
