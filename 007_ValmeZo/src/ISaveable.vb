''' <summary>
''' Save contract made of text content, hooks before and after saving, and a location. ISaveableAs
''' adds a default name and a settable location; ISaveableWithoutSaveLocation adds a read location.
''' </summary>
Public Interface ISaveable
    Function FileContent() As String
    Sub OnBeforeSave()
    Sub OnAfterSave()
    ReadOnly Property SaveLocation As FileLocation
End Interface

Public Interface ISaveableAs
    Inherits ISaveable
    ReadOnly Property DefaultFileName As String
    ''' <summary>
    ''' Shadows the read-only base SaveLocation with a settable one, so code typed as ISaveable
    ''' still sees only the getter.
    ''' </summary>
    Shadows Property SaveLocation As FileLocation

    Sub OnBeforeSaveAs()

End Interface

Public Interface ISaveableWithoutSaveLocation
    Inherits ISaveable
    '<OBSOLETEEN2017
    ReadOnly Property ReadLocation As Common.FileLocation


End Interface
