' Declares a directory's location and binding configuration, with an authorizations-changed event
' and a method to raise it.
Imports ValmeZo

Namespace View
Public Interface INodeFileSystemAuthorization

    Event AuthorizationsChanged As EventHandler

    ReadOnly Property DirectoryLocation As IDirectoryLocation

    ReadOnly Property BindingConfiguration As BindingConfiguration

    Sub RaiseAuthorizationsChanged()

End Interface
End Namespace
