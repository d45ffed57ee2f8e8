' Adapts format, expression, data source, color, mail address and XML values to the Sydadex SQL
' serialization layer, and exposes cached Active Directory lookups. Each serializer holds its
' value in Item through its base constructor: string constructors parse text into that item,
' Serialize turns it back into Sydadex text, and Deserialize hands back the wrapped item
' unchanged. The converters choose their target object at construction through VB overload
' resolution, and Convert returns it. ActiveDirectory resolves the forest and computer domain once
' at type initialization. When there is no domain it falls back to the machine name and a WinNT
' path, and it caches root groups per path and per user in concurrent dictionaries.
Imports Sydadex.Sql
Imports System.IO
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Drawing
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Net.Mail
Imports System.Text
Imports System.Data.Common
Imports System.DirectoryServices.AccountManagement
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Claims
Imports Microsoft.IdentityModel.Tokens
Imports System.IdentityModel.Tokens.Jwt
Imports System.ComponentModel
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Collections.Concurrent
Imports ValmeZo.Language
Imports ValmeZoCS

#Region "Sql"

<SDL("BASIC FORMAT")>
Public Class BasicFormatSerializer
    Inherits Serializer(Of BasicFormat)
#Region "constructors"
    ''' <summary>
    ''' Starts from a fresh BasicFormat so FormatType can be set straight away without a null Item.
    ''' </summary>
    Public Sub New()
        Item = New BasicFormat
    End Sub
    Public Sub New(bf As BasicFormat)
        MyBase.New(bf)
    End Sub
#End Region
#Region "properties"
    Public Property FormatType As BasicFormatTypes
        Get
            Return Item.FormatType
        End Get
        Set(value As BasicFormatTypes)
            item.FormatType = value
        End Set
    End Property

#End Region
#Region "overrides"
    Public Overrides Function Serialize() As String
        ' An Empty format serializes to Nothing instead of text, so it yields no value at all;
        ' every other type uses the base serialization.
        Return If(FormatType = BasicFormatTypes.Empty, Nothing, MyBase.Serialize)
    End Function
#End Region
End Class
Public Class SydadexExpressionSerialier
    Inherits CustomSerializer(Of SydadexExpression)
    Implements IDeserializer
#Region "Constructors"
    Public Sub New(item As SydadexExpression)
        MyBase.New(item)
    End Sub
    ''' <summary>
    ''' Both the IExpression and Object overloads wrap their argument in a SydadexExpression, so
    ''' Item always has the same type whichever constructor ran.
    ''' </summary>
    Public Sub New(item As IExpression)
        MyBase.New(New SydadexExpression(item))
    End Sub
    Public Sub New(item As Object)
        MyBase.New(New SydadexExpression(item))
    End Sub
#End Region
#Region "overrides"
    Public Overrides Function Serialize() As String
        ' A Query has its own Sydadex text. Any other value is first passed through RenreVo and
        ' turned into an expression before serializing.
        If TypeOf Item.Value Is Query Then Return CType(Item.Value, Query).SydadexSerialize
        Return Item.RenreVo.ToExpression.SydadexSerialize
    End Function
#End Region
#Region "IDeserializer"
    Public Function Deserialize() As Object Implements Sql.IDeserializer.Deserialize
        Return Item
    End Function
#End Region
End Class

Public Class DataSourceSerializer
    Inherits CustomSerializer(Of IDataSource)
    Implements IDeserializer
#Region "Constructor"
    Public Sub New(item As IDataSource)
        MyBase.new(item)
    End Sub
#End Region
#Region "overrides"
    Public Overrides Function Serialize() As String
        ' Delegates the whole data source to SdlSerializer instead of writing text here.
        Return New SdlSerializer(Item).Serialize()
    End Function
#End Region

#Region "IConvertible"
    Public Function Deserialize() As Object Implements Sql.IDeserializer.Deserialize
        Return Item
    End Function
#End Region
End Class

<SDL("DRAWING COLOR", SerializationModes.Sql)>
Friend Class DrawingColorSerializer
    Inherits Serializer(Of Color)
#Region "constructors"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Evaluates the expression to a string, then continues down the chain of String, Byte(),
    ''' Integer and Color.FromArgb constructors.
    ''' </summary>
    Public Sub New(expr As IExpression)
        Me.New(expr.Evaluate(Of String))
    End Sub
    Public Sub New(item As Color)
        MyBase.New(item)
    End Sub
    ''' <summary>
    ''' Byte() goes to Integer through ToInteger, and then to Color.FromArgb in the Integer
    ''' overload.
    ''' </summary>
    Public Sub New(bytes As Byte())
        Me.New(bytes.ToInteger())
    End Sub
    Public Sub New(hex As String)
        ' Hex text becomes bytes through ToByteArray and then follows the Byte() constructor's
        ' path, so all text inputs end in Color.FromArgb.
        Me.New(hex.ToByteArray())
    End Sub
    Public Sub New(argb As Integer)
        MyBase.New(Color.FromArgb(argb))
    End Sub
#End Region
#Region "properties"
    Public Property Name As String 'Hexadecimal value
        Get
            Return Item.ToHex()
        End Get
        Set(value As String)
            ' The setter repeats the String constructor's chain of ToByteArray, ToInteger and
            ' FromArgb on the new value and replaces Item.
            item = Color.FromArgb(value.ToByteArray.ToInteger)
        End Set
    End Property
#End Region
End Class

Public Class EngineActionConverter
    Implements ITypeConverter(Of EngineAction)

#Region "ITypeConverter(Of IStatement)"

    ''' <summary>
    ''' Set only by the constructors, so each converter instance yields one fixed EngineAction.
    ''' </summary>
    Public ReadOnly Property Convert As EngineAction Implements ITypeConverter(Of EngineAction).Convert

#End Region

#Region "Constructors"

    Public Sub New(statements As IEnumerable(Of IStatement))
        ' Only a sequence of exactly one ActionStatement converts that statement directly. An
        ' empty sequence or several statements, e.g. two queries, are wrapped together in one
        ' ExecuteStatementsAction.
        If statements.Count = 1 AndAlso TypeOf statements.Single Is ActionStatement Then
            _Convert = statements.Single.ConvertTo(Of EngineAction)()
        Else
            _Convert = New ExecuteStatementsAction(statements)
        End If
    End Sub

    Public Sub New(stm As IGenericObject)
        ' Takes the object's Value as already being an EngineAction; CType throws
        ' InvalidCastException if it is some other type.
        _Convert = CType(stm.Value, EngineAction)
    End Sub
    Public Sub New(stm As ActionStatement)
        ' Builds the EngineAction reflectively through InvokeConstructor, passing the statement as
        ' the constructor argument.
        _Convert = CType(GetType(EngineAction).InvokeConstructor(stm), EngineAction)
    End Sub

    Public Sub New(stm As IQueryStatement)
        _Convert = New ExecuteQueryAction(stm)
    End Sub

    Public Sub New(stm As IJsonStatement)
        _Convert = New ExecuteJsonAction(stm)
    End Sub

    ''' <summary>
    ''' VB picks this overload only when the argument's static type matches none of the more
    ''' specific ones, so any other statement runs as a non-query.
    ''' </summary>
    Public Sub New(stm As IStatement)
        _Convert = New ExecuteNonQueryAction(stm)
    End Sub

#End Region

End Class

Public Class FileLocationConverter
    Implements ITypeConverter(Of FileLocation)
    Implements IFileSystemSerializer

#Region "ITypeConverter(Of FileInfo)"

    Public ReadOnly Property Convert As FileLocation Implements ITypeConverter(Of FileLocation).Convert
        Get
            ' Builds a new FileInfoLocation on every read, resolving Location against whatever
            ' BaseDirectory holds at that moment.
            Return New FileInfoLocation(Location.ToFileInfo(BaseDirectory))
        End Get

    End Property

#End Region

#Region "Properties"

    'directorio base para la resolución de la url
    Public Property BaseDirectory As GenericPathString Implements Sql.IFileSystemSerializer.BaseDirectory

    'localización del fichero
    Private _Location As String
    Public Property Location As String
        Get
            Return _Location
        End Get
        Set(value As String)
            _Location = value
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New(location As String)
        ' Me. refers to the property, because VB's case-insensitive lookup would otherwise bind
        ' the parameter of the same name.
        Me.location = location
    End Sub

#End Region

End Class


Public Class FormatSerializer
    Inherits CustomSerializer(Of IFormat)
    Implements IDeserializer
#Region "Constructor"
    Sub New(format As IFormat)
        MyBase.New(format)
    End Sub
    Public Sub New(value As String)
        ' Parses the text through ToFormat and then wraps the result like the IFormat constructor.
        Me.New(value.ToFormat)
    End Sub
#End Region
#Region "Deserializers"
    Public Function Deserialize() As Object Implements Sql.IDeserializer.Deserialize
        Return Item
    End Function
#End Region
#Region "Overrides"
    ''' <summary>The format's text (DisplayFormat: "N2", "P0" ...), which String.ToFormat reads back.</summary>
    Overrides Function Serialize() As String
        Return Item.DisplayFormat.SydadexSerialize
    End Function
#End Region
End Class
Public Class MailAdressesSerializer
    Inherits CustomSerializer(Of IEnumerable(Of MailAddress))
    Implements IDeserializer
#Region "constructors"
    Public Sub New(mails As IEnumerable(Of MailAddress))
        MyBase.New(mails)
    End Sub
    Public Sub New(mails As String)
        ' Parses the string into addresses through ToMailAddresses; the reverse path is
        ' NiceToString in Serialize.
        MyBase.New(mails.ToMailAddresses())
    End Sub
#End Region

#Region "IConvertible"
    Public Function Deserialize() As Object Implements Sql.IDeserializer.Deserialize
        Return Item
    End Function
#End Region
#Region "Overrides"
    Overrides Function Serialize() As String
        ' Renders the addresses with NiceToString and then escapes that text through
        ' SydadexSerialize.
        Return Item.NiceToString.SydadexSerialize
    End Function
#End Region
End Class
Public Class MailAdressesSerializer2
    Inherits CustomSerializer(Of List(Of MailAddress))
    Implements IDeserializer
#Region "constructors"
    Public Sub New(mails As List(Of MailAddress))
        MyBase.New(mails)
    End Sub
    Public Sub New(mails As String)
        ' The same parse as the other mail serializer, materialized with ToList to fit the
        ' List-typed base.
        MyBase.New(mails.ToMailAddresses().ToList)
    End Sub
#End Region

#Region "IConvertible"
    Public Function Deserialize() As Object Implements Sql.IDeserializer.Deserialize
        Return Item
    End Function
#End Region
#Region "Overrides"
    Overrides Function Serialize() As String
        Return Item.NiceToString.SydadexSerialize
    End Function
#End Region
End Class
Public Class MailAdressSerializer
    Inherits CustomSerializer(Of MailAddress)
#Region "constructors"
    Sub New(mail As MailAddress)
        MyBase.New(mail)
    End Sub
    Sub New(mail As String)
        ' Parses a single address through ToMailAddress; Serialize writes it back with
        ' NiceToString.
        MyBase.New(mail.ToMailAddress)
    End Sub
#End Region
#Region "overrides"
    Overrides Function Serialize() As String
        Return Item.NiceToString.SydadexSerialize
    End Function
#End Region
End Class
Public Class XDocumentSerializer
    Inherits CustomSerializer(Of XDocument)
    Implements IDeserializer
#Region "Constructor"
    Public Sub New(xdoc As XDocument)
        MyBase.new(xdoc)
    End Sub
    Public Sub New(xml As String)
        ' XDocument.Parse throws XmlException on malformed text, so construction fails rather than
        ' holding an empty document.
        MyBase.new(XDocument.Parse(xml))
    End Sub
#End Region
#Region "Overrides"
    Overrides Function Serialize() As String
        ' DisableFormatting writes the XML on one line without indentation before it is escaped as
        ' Sydadex text.
        Return Item.ToString(SaveOptions.DisableFormatting).SydadexSerialize
    End Function
#End Region
#Region "IConvertible"
    Public Function Deserialize() As Object Implements Sql.IDeserializer.Deserialize
        Return Item
    End Function
#End Region
End Class
#End Region

#Region "ActiveDirectory"

''' <summary>
''' Shared-only helpers; the instance is never meant to be created, hence MustInherit.
''' </summary>
Public MustInherit Class ActiveDirectory
    Implements IStatic

#Region "Methods"
    ''' <summary>
    ''' Shared initializers run once per process; GetForest and GetComputerDomain swallow failures,
    ''' leaving these fields Nothing when no domain is reachable.
    ''' </summary>
    Private Shared _Forest As System.DirectoryServices.ActiveDirectory.Forest = GetForest()
    Private Shared _ComputerDomain As System.DirectoryServices.ActiveDirectory.Domain = GetComputerDomain()

    Private Shared ReadOnly Property Forest() As System.DirectoryServices.ActiveDirectory.Forest
        Get
            Return _Forest
        End Get
    End Property
    Private Shared ReadOnly Property ComputerDomain() As System.DirectoryServices.ActiveDirectory.Domain
        Get
            Return _ComputerDomain
        End Get
    End Property

    Public Shared ReadOnly Property ComputerDomainName() As String
        Get
            ' Without a computer domain, the local machine name stands in for the domain name.
            Return If(ComputerDomain Is Nothing, Device.ComputerName, ComputerDomain.Name)
        End Get
    End Property

    Public Shared ReadOnly Property ForestName() As String
        Get
            Return Forest?.Name
        End Get
    End Property

    Public Shared ReadOnly Property ForestDomains() As IEnumerable(Of String)
        Get
            ' Projects each domain of the current forest to its name.
            Return Forest.Domains.Cast(Of System.DirectoryServices.ActiveDirectory.Domain).Select(Function(d) d.Name)
        End Get
    End Property

    Public Shared Function GetFullyQualifiedName(friendlyDomainName As String) As String
        If ComputerDomain Is Nothing Then Return Nothing
        ' Queries the directory for the friendly name and returns the domain's full name. It
        ' returns Nothing when the machine itself is not in a domain.
        Return System.DirectoryServices.ActiveDirectory.Domain.GetDomain(New System.DirectoryServices.ActiveDirectory.DirectoryContext(System.DirectoryServices.ActiveDirectory.DirectoryContextType.Domain, friendlyDomainName)).Name
    End Function
    Public Shared Function GetLdapPath(friendlyDomainName As String) As String
        If friendlyDomainName Is Nothing OrElse ComputerDomain Is Nothing OrElse (friendlyDomainName = "?" Or friendlyDomainName = "*") Then
            Return RootPath
        End If
        Return $"LDAP://{GetFullyQualifiedName(friendlyDomainName)}"
    End Function
    Public Shared ReadOnly Property RootPath() As String
        Get
            Return If(ComputerDomain Is Nothing, $"WinNT://{Device.ComputerName}", $"LDAP://{ComputerDomain.Name}")
        End Get
    End Property
    Public Shared ReadOnly Property CurrentUserRootGroup As ActiveDirectoryGroup
        Get
            Return GetRootGroup(RootPath)
        End Get
    End Property

    Shared DicUsers As ConcurrentDictionary(Of String, ActiveDirectoryGroup) = New ConcurrentDictionary(Of String, ActiveDirectoryGroup)
    Shared DicRoots As ConcurrentDictionary(Of String, ActiveDirectoryGroup) = New ConcurrentDictionary(Of String, ActiveDirectoryGroup)
    Public Shared ReadOnly Property FindGroup(commonName As String) As ActiveDirectoryGroup
        Get
            ' A name containing "//" is taken as a full directory path and built directly,
            ' skipping the search.
            If commonName.Contains("//") Then
                Return New ActiveDirectoryGroup(commonName)
            End If

            ' Otherwise it searches every group under the current root for an exact Name match and
            ' takes the first. Any miss throws with a message that includes a sample path.
            Dim found = CurrentUserRootGroup.AllGroups.Where(Function(g) g.Name = commonName).FirstOrDefault

            If found IsNot Nothing Then Return found
            Dim example = "LDAP://cn=Jane Doe,ou=Consultants,ou=colleague,dc=corp,dc=example"

            Throw New SydadexException(String.Format(Literals.GroupNotFoundTryUsingTheDistinguishedNamesOrFullPathParameterBetweenParentheses, example))
        End Get
    End Property
    Public Shared Function GetUserRootGroup(user As String) As ActiveDirectoryGroup
        ' Caches one root group per user string. Users from the same domain resolve to the same
        ' path and so share the DicRoots entry.
        Return DicUsers.GetOrAdd(user, Function() GetRootGroup(GetLdapPath(GetDomainName(user))))
    End Function
    Public Shared Function GetDomainName(user As String) As String
        ' A name without a backslash has no domain part, so it returns Nothing, which GetLdapPath
        ' maps to RootPath.
        If Not user.Contains("\") Then Return Nothing
        Return user.Split("\").First
    End Function

    Private Shared Function GetRootGroup(path As String) As ActiveDirectoryGroup
        Try
            ' If the factory throws PlatformNotSupportedException, GetOrAdd stores nothing, so the
            ' lookup is retried on the next call.
            Return DicRoots.GetOrAdd(path, Function() New ActiveDirectoryGroup(path))
        Catch ex As PlatformNotSupportedException
            Return Nothing
        End Try
    End Function

    Public Shared Function GroupsOf(user As String) As IEnumerable(Of String)
        ' Finds the user's root group and asks it for the user's groups through GruposDe.
        Return GetUserRootGroup(user).GruposDe(user)
    End Function

    Public Shared Sub ForgiveGroupsAndUsers()
        ' Only the cached groups are told to forget; both dictionaries keep their entries, so
        ' later lookups reuse the same group objects.
        For Each el In DicRoots.Values
            el.ForgiveGroupsAndUsers()
        Next
    End Sub

    Private Shared Function GetForest() As DirectoryServices.ActiveDirectory.Forest
        Try
            Return DirectoryServices.ActiveDirectory.Forest.GetCurrentForest
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Private Shared Function GetComputerDomain() As DirectoryServices.ActiveDirectory.Domain
        Try
            Return DirectoryServices.ActiveDirectory.Domain.GetComputerDomain
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Obtiene la ruta del dominio en la carpeta raiz.
    ''' </summary>
    ''' <returns>Ruta del dominio</returns>
    Public Shared ReadOnly Property RootDse As String
        Get
            Try
                ' Reads defaultNamingContext from rootDSE; any failure, such as no reachable
                ' domain, yields Nothing, and Using disposes the entry.
                Using asRootDse As New System.DirectoryServices.DirectoryEntry("LDAP://rootDSE")
                    Dim sNamingContext As String = asRootDse.Properties("defaultNamingContext").Value
                    Dim path As String = "LDAP://" & sNamingContext
                    Return path
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
#End Region
End Class

#End Region
