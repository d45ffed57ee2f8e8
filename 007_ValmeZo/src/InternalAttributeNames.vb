''' <summary>
''' Internal attribute names; ComponentName is the only member, with value 0.
''' </summary>
Public Enum InternalAttributeNames
    ComponentName
End Enum
