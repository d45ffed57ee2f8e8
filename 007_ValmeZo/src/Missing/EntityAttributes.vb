' Attributes of the entity interfaces (ICalendarEntity ...) that Database and EntityType read.

''' <summary>
''' The column of the property cannot hold NULL.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class IsRequiredAttribute
    Inherits Attribute
End Class

''' <summary>
''' The property that describes an entity in lists (EntityType.DescriptionProperty).
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class DescriptionEntityAttribute
    Inherits Attribute
End Class
