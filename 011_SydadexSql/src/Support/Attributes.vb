''' <summary>
''' Name under which a class or property is known to scripts (CronoViews take their view name
''' from it).
''' </summary>
<AttributeUsage(AttributeTargets.All, AllowMultiple:=False, Inherited:=True)>
Public Class NameAttribute : Inherits Attribute
    Public ReadOnly Property Name As String
    Public Sub New(name As String)
        Me.Name = name
    End Sub
    ''' <summary>A CronoView of the crono schema: crono$ followed by the member name (crono$Dates).</summary>
    Public Sub New(view As CronoViewName)
        Me.Name = "crono$" & view.ToString
    End Sub
End Class

''' <summary>
''' Marks a type as serializable to SDL under the given object name, e.g. SDL("TABLE") is
''' written TABLE (...).
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface Or AttributeTargets.Enum, AllowMultiple:=False, Inherited:=False)>
Public Class SDL : Inherits Attribute : Implements ISDL
    Public ReadOnly Property Name As String Implements ISDL.Name
    Public ReadOnly Property SerializationMode As SerializationModes Implements ISDL.SerializationMode
    Public Sub New(name As String, Optional serializationMode As SerializationModes = SerializationModes.Normal)
        Me.Name = name
        Me.SerializationMode = serializationMode
    End Sub
End Class

''' <summary>The property is never written to SDL nor read from it.</summary>
<AttributeUsage(AttributeTargets.All)>
Public Class NoSerialize : Inherits Attribute
End Class

''' <summary>The property is left out of the SDL text when its value is an empty string or an empty collection.</summary>
<AttributeUsage(AttributeTargets.Property Or AttributeTargets.Class Or AttributeTargets.Interface)>
Public Class DontSerializeEmpty : Inherits Attribute
End Class

''' <summary>The property is left out of the SDL text when its value equals the value of a new instance.</summary>
<AttributeUsage(AttributeTargets.Property Or AttributeTargets.Class Or AttributeTargets.Interface)>
Public Class DontSerializeDefaultValue : Inherits Attribute
End Class

''' <summary>The property's value is written on lines of its own even when the object is written in one line.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class DontSerializeInOneLine : Inherits Attribute
End Class

''' <summary>
''' Order of preference: on a type, which of several candidate classes is chosen when reading;
''' on a property, the place it takes when writing (lower first).
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface Or AttributeTargets.Property)>
Public Class SerializationPriorityAttribute : Inherits Attribute
    Public ReadOnly Property Priority As SerializationPriorities
    Public Sub New(priority As SerializationPriorities)
        Me.Priority = priority
    End Sub
End Class

''' <summary>The object is written as an encrypted Data assignment (see GenericObjectValue.Deserialize).</summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface Or AttributeTargets.Property)>
Public Class SerializeEncryptedAttrribute : Inherits Attribute
End Class

''' <summary>The class stands for a string (a path, a route) and takes string values.</summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class StringWidening : Inherits Attribute
End Class

''' <summary>A .NET function callable from RenreVo under SqlName.</summary>
<AttributeUsage(AttributeTargets.Method)>
Public Class CronoFunction : Inherits Attribute
    Public ReadOnly Property Description As String
    Public Property SqlName As String
    Public Sub New(description As String)
        Me.Description = description
    End Sub
End Class

''' <summary>A .NET aggregate callable from RenreVo under SqlName.</summary>
<AttributeUsage(AttributeTargets.Method)>
Public Class CronoAggregate : Inherits CronoFunction
    Public Sub New(description As String)
        MyBase.New(description)
    End Sub
End Class

''' <summary>
''' The table an entity type (or an enum) is stored in, and the database type it belongs to.
''' Without a name the table takes the type's name.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface Or AttributeTargets.Enum)>
Public Class TableNameAttribute : Inherits Attribute
    Public ReadOnly Property DatabaseType As Type
    Public ReadOnly Property Name As String
    Public Sub New()
    End Sub
    Public Sub New(databaseType As Type, name As String)
        Me.DatabaseType = databaseType
        Me.Name = name
    End Sub
    Public ReadOnly Property TableIdentifier As IIdentifier
        Get
            If Name.IsNullOrEmpty Then Return Nothing
            Return New Identifier(IdentifierType.Table, Name)
        End Get
    End Property
End Class

''' <summary>An older SDL name of the type or property that is still accepted when reading.</summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface Or AttributeTargets.Property, AllowMultiple:=True)>
Public Class ObsoleteNameAttribute : Inherits Attribute
    Public ReadOnly Property Name As String
    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class

''' <summary>Other names of a function.</summary>
<AttributeUsage(AttributeTargets.All)>
Public Class SynonymsAttribute : Inherits Attribute
    Public ReadOnly Property Synonyms As String()
    Public Sub New(ParamArray synonyms As String())
        Me.Synonyms = synonyms
    End Sub
End Class

''' <summary>Marks the type whose namespace is the assembly's default namespace (see ExtensionesDeAssembly).</summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Module)>
Public Class DefaultNamespaceAttribute : Inherits Attribute
End Class

''' <summary>The dictionary property that takes the assignments the type has no property for.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class CustomAssigmentsAttribute : Inherits Attribute
End Class

''' <summary>An assembly whose types take part in SDL serialization and CronoViews.</summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class AssemblyCronoAwareAttribute : Inherits Attribute
End Class

''' <summary>Position of a CronoView parameter when it is given without a name.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class IndexAttribute : Inherits Attribute
    Public ReadOnly Property Index As Integer
    Public Sub New(index As Integer)
        Me.Index = index
    End Sub
End Class

''' <summary>The place of a property among those written to SDL (lower first).</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class SerializationOrderAttribute : Inherits Attribute
    Public ReadOnly Property Order As Integer
    Public Sub New(order As Integer)
        Me.Order = order
    End Sub
End Class

''' <summary>Among several classes that could be built for the same construction, the one to take (see ExtensionesDeType.Default).</summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=False)>
Public Class DefaultClassAttribute : Inherits Attribute
End Class

''' <summary>The property's value is written as a plain string (a folder as its path), not as an SDL literal or object.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class SerializeAsString : Inherits Attribute
End Class

''' <summary>No property of the type is written while it has its default value (DontSerializeDefaultValue on all of them).</summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Interface)>
Public Class DontSerializeDefaultProperties : Inherits Attribute
End Class
