Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Web
Imports System.Xml.Serialization
Imports Sydadex.Sql

Public Class Aviso
    Private ReadOnly Texto As String

    Sub New(txt As String)
        texto = txt
    End Sub

    Overrides Function ToString() As String
        Return Texto
    End Function
End Class

<SDL("BINDING CONFIGURATION")>
Public Class BindingConfiguration
    Property Name As String
    Property Location As IDirectoryLocation
    Property Host As String = "*"
    Property AuthenticationMode As SydadexAuthenticationMode 
    Property AllowAnonymousAccess As Boolean
    Property IsEnabled As Boolean = True
    <NoSerialize> ReadOnly Property Properties As IBindingProperties
        Get
            Dim a = Me.Location
            If a Is Nothing Then Return Nothing
            Return a.BindingProperties
        End Get
    End Property

    <NoSerialize> ReadOnly Property ActiveCatalogsLocation As IDirectoryLocation
        Get
            Return CatalogsLocation.IfIsNull(Location)
        End Get
    End Property

    <DontSerializeEmpty> Property CatalogsLocation As IDirectoryLocation

    Sub New()

    End Sub

    <JustForTestingProposes>
    Sub New(dir As DirectoryInfo)
        Me.Location = New DirectoryInfoLocation(dir)
    End Sub
End Class



''' <summary>
''' Repositorio con capacidad de vigencia.
''' </summary>
''' <typeparam name="T">Tipo de elementos manejados.</typeparam>
Public Class Cache(Of T)
    Private Dic As New Dictionary(Of String, CacheItem(Of T))

    Sub Add(key As String, item As T)
        If Dic.ContainsKey(key) Then Dic.Remove(key)
        Dic.Add(key, New CacheItem(Of T)(item))
    End Sub

    Function Item(key As String) As T
        If Dic.ContainsKey(key) Then
            Return Dic(key).Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Retona el valor para la llave y vigencia especificados, 
    ''' o null si no lo encuentra o ya expiró.
    ''' </summary>
    Function Item(key As String, validity As TimeSpan) As T
        If ContainsKey(key, validity) Then
            Return Item(key)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Retona el valor para la llave y vigencia especificados, 
    ''' o un valor nuevo creado por createfunction si no lo encuentra o ya expiró.
    ''' </summary>
    Function Item(key As String, validity As TimeSpan, createfunction As Func(Of String, T)) As T
        If ContainsKey(key, validity) Then
            Return Item(key)
        Else
            Dim a = createfunction.Invoke(key)
            Me.Add(key, a)
            Return a
        End If
    End Function

    Function ContainsKey(key As String) As Boolean
        Return Dic.ContainsKey(key)
    End Function

    Function ContainsKey(key As String, validity As TimeSpan) As Boolean
        If Dic.ContainsKey(key) Then
            Return Date.Now.Subtract(Dic(key).Time) < validity
        Else
            Return False
        End If
    End Function

End Class
