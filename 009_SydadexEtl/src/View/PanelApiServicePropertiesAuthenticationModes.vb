' Enumerates three authentication choices, with values assigned in declaration order.
Namespace Sydadex.Etl.View
Public Enum PanelApiServicePropertiesAuthenticationModes
    ''' <summary>
    ''' None is zero, the default for unset fields of this type.
    ''' </summary>
    None
    Bearer
    ApiKey
End Enum
End Namespace
