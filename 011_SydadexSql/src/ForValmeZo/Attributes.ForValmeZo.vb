Imports System.Reflection

''' <summary>
''' A description that may be read from a resource class: &lt;Description(GetType(Literals), "Key")&gt;
''' reads the Shared property Key of Literals when it is asked (so in the culture current then).
''' </summary>
Public Class DescriptionAttribute
    Inherits System.ComponentModel.DescriptionAttribute

    Private ReadOnly ResourceType As Type
    Private ReadOnly ResourceName As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(description As String)
        MyBase.New(description)
    End Sub

    Public Sub New(resourceType As Type, resourceName As String)
        MyBase.New(resourceName)
        Me.ResourceType = resourceType
        Me.ResourceName = resourceName
    End Sub

    ''' <summary>A member stored under a code (a culture code such as "es"), described by a resource.</summary>
    Public Sub New(code As String, resourceType As Type, resourceName As String)
        Me.New(resourceType, resourceName)
        Me.Code = code
    End Sub

    ''' <summary>The code the member is stored under (ExtensionesDeEnum.CodeAttribute), or Nothing.</summary>
    Public ReadOnly Property Code As String

    Public Overrides ReadOnly Property Description As String
        Get
            If ResourceType Is Nothing Then Return MyBase.Description
            Dim p = ResourceType.GetProperty(ResourceName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
            Dim text = TryCast(p?.GetValue(Nothing), String)
            Return If(text, ResourceName)
        End Get
    End Property

End Class

''' <summary>The group an engine action is listed under (CategoryAttribute, as Sydadex.Sql names it).</summary>
Public Class CategoryAttribute
    Inherits System.ComponentModel.CategoryAttribute

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(category As String)
        MyBase.New(category)
    End Sub

End Class

''' <summary>
''' Marks the property that holds an object's body: the items written inside it (the actions of an IF
''' or FOR EACH action), as opposed to its named properties.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class ContentAttribute
    Inherits Attribute
End Class
