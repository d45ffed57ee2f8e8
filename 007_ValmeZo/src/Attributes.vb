' Declares custom attributes that are read back by reflection, most of them markers or holders of
' one value. JsonEncryptedAttribute plugs a JsonEncryptedConverter into System.Text.Json. The
' JsonNamingPolicy attributes carry a naming policy, with shortcuts for camel case and lower snake
' case. ImageAttribute holds optional icons in three sizes. ExtensionDescriptionAttribute parses a
' pipe-separated extension list when it is constructed and turns it into a file-dialog filter
' string.
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports Sydadex.CommonCS
Imports Sydadex.Sql
Public Class JsonEncryptedAttribute
    Inherits JsonConverterAttribute

    ''' <summary>
    ''' Ignores typeToConvert and returns a new JsonEncryptedConverter for whatever the attribute is
    ''' applied to.
    ''' </summary>
    Public Overrides Function CreateConverter(typeToConvert As Type) As System.Text.Json.Serialization.JsonConverter
        Return New JsonEncryptedConverter
    End Function

End Class
Public Class JsonNamingPolicyAttribute
    Inherits Attribute
    Public Sub New(policyName As String)
        ' Resolves the policy by looking up policyName as a static property of the
        ' JsonNamingPolicy type, so the name is expected to match a member such as CamelCase.
        Me.Policy = ExtensionesDeType.GetValueStaticProperty(Of JsonNamingPolicy)(GetType(JsonNamingPolicy), policyName)
    End Sub
    Public Sub New(policy As JsonNamingPolicy)
        Me.Policy = policy
    End Sub
    Public Property Policy As JsonNamingPolicy
End Class
Public Class JsonNamingCamelCasePolicyAttribute
    Inherits JsonNamingPolicyAttribute
    Public Sub New()
        MyBase.New(JsonNamingPolicy.CamelCase)
    End Sub
End Class
Public Class JsonNamingSnakeCaseLowerPolicyAttribute
    Inherits JsonNamingPolicyAttribute
    Public Sub New()
        MyBase.New(JsonNamingPolicy.SnakeCaseLower)
    End Sub
End Class

Public Class FileNameAttribute
    Inherits Attribute

    Sub New(name As String)
        Me.Name = name
    End Sub

    Public Property Name As String

End Class
''' <summary>
''' Each size is nullable and stays Nothing unless a constructor sets it. A constructor sets either
''' one size or 16 together with 24 or 32, never 24 with 32.
''' </summary>
Public Class ImageAttribute
    Inherits Attribute
    Public ReadOnly Property Image16 As Images16?
    Sub New(img As Images16)
        Me.Image16 = img
    End Sub
    Public ReadOnly Property Image24 As Images24?

    Sub New(img As Images24)
        Me.Image24 = img
    End Sub

    Public ReadOnly Property Image32 As Images32?

    Sub New(img As Images32)
        Me.Image32 = img
    End Sub
    Sub New(img16 As Images16, img24 As Images24)
        Me.Image16 = img16
        Me.Image24 = img24
    End Sub
    Sub New(img16 As Images16, img32 As Images32)
        Me.Image16 = img16
        Me.Image32 = img32
    End Sub
End Class
Public Class CheckMigrationAttribute
    Inherits Attribute

    Sub New(description As String)
        Me.Description = description
    End Sub

    Public Property Description As String

End Class
Public Class ConsoleProgramAttribute
    Inherits Attribute

    Sub New(t As Type)
        ConsoleProgramType = t
    End Sub

    Public Property ConsoleProgramType As Type

End Class
Public Class DriveCredentialsAttribute
    Inherits Attribute

    Sub New(t As Type)
        Me.Type = t
    End Sub
    Public Property Type As Type
End Class
Public Class ExtensionDescriptionAttribute
    Inherits DescriptionAttribute

    Public Property Pattern As String
    Private ComaSeparatedExtensions As String
    Private SemicolonSeparatedExtensions As String
    ''' <summary>
    ''' A deferred LINQ query over the split input, so it is re-run on each enumeration rather than
    ''' stored as a list.
    ''' </summary>
    Private _Extensions As IEnumerable(Of String)

    ''' <summary>
    ''' With Description Text, this yields Text (*.txt, *.csv)|*.txt;*.csv from the two lists joined
    ''' in ReadExtensions.
    ''' </summary>
    Public ReadOnly Property ToFilter As String
        Get
            Return $"{Description} ({ComaSeparatedExtensions})|{SemicolonSeparatedExtensions}"
        End Get
    End Property

    Friend ReadOnly Property Extensiones As IEnumerable(Of String)
        Get
            Return _Extensions
        End Get
    End Property

    Public Sub New(description As String, extension As String)
        MyBase.New(description)
        ReadExtensions(extension)
    End Sub

    Public Sub New(type As Type, literalName As String, extension As String)
        MyBase.New(type, literalName)
        ReadExtensions(extension)
    End Sub

    ''' <summary>
    ''' "*.txt | *.csv" gives Pattern *.txt, the comma list "*.txt, *.csv" and the semicolon list
    ''' "*.txt;*.csv". If any entry does not start with "*.", the constructor throws. An empty
    ''' string splits into one empty entry, so it throws too.
    ''' </summary>
    Private Sub ReadExtensions(extension As String)
        _Extensions = extension.Split("|").Select(Function(s) s.Trim())
        Me.Pattern = Me.Extensiones.First
        Me.ComaSeparatedExtensions = String.Join(", ", Me.Extensiones)
        Me.SemicolonSeparatedExtensions = String.Join(";", Me.Extensiones)
        For Each e In Me.Extensiones
            If Not e.StartsWith("*.") Then Throw New SydadexException(String.Format(Language.Literals.BadExtensionDefinitionExceptionMessage, Description))
        Next e
    End Sub
End Class
Public Class GeneratorIgnoreAttribute
    Inherits Attribute
End Class
Public Class InitializeAttribute
    Inherits Attribute
End Class
Public Class JustForTestingProposesAttribute
    Inherits Attribute
End Class
Public Class MarkAttributeAttribute
    Inherits Attribute
    Sub New(mark As Object)
        Me.Mark = mark
    End Sub
    Public ReadOnly Mark As Object
End Class
Public Class NonTranslatableDescriptionAttribute
    Inherits DescriptionAttribute

    Sub New(description As String)
        MyBase.New(description)
    End Sub

End Class
Public Class NumerationAttribute
    Inherits Attribute
End Class
Public Class PathAttribute
    Inherits Attribute

    Sub New(path As String)
        Me.Path = path
    End Sub

    Property Path As String

End Class
Public Class DefaultAuthorizationAttribute
    Inherits Attribute
    Public Sub New(mode As AuthorizationMode)
        Me.Mode = mode
    End Sub
    Public Property Mode As AuthorizationMode

End Class
