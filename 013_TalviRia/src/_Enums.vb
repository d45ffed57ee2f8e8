Namespace View

''' <summary>
''' Representa las diferentes vistas que se pueden mostrar cuando se cambia la ubicación del 
''' archivo de la BD.
''' </summary>
Public Enum MainWindowViews
    Properties
    Bindings
End Enum

''' <summary>
''' Representa las vistas que pueden existir en el panel que tiene la configuración de conexión al 
''' servidor.
''' </summary>
Public Enum PanelBindingConfigurationViews As Integer
    ''' <summary>
    ''' Members take the values 0 to 3 in declared order, so reordering changes their numbers.
    ''' </summary>
    General
    Users
    Authorizations
    CatalogsAuthorizations
End Enum

End Namespace
