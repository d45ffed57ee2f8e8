' A saveable that checks whether it can save and saves in its own way.
Imports System.Text.Json.Serialization

Public Interface ICustomSaveable
    Inherits ISaveable

    Function CanSave() As Boolean

    Sub CustomSave()

End Interface
