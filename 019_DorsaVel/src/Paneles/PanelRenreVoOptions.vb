Namespace Paneles

    ''' <summary>
    ''' How a piece of code is shown (<see cref="PanelRenreVo"/>, <see cref="PanelSql"/>): the text panel's options, the
    ''' catalog the code reads from, and whether it can be copied or saved to a file.
    ''' </summary>
    Public Class PanelRenreVoOptions
        Inherits PanelTextOptions
        Public Property Catalog As ICommonCatalog
        Public Property AllowCopy As Boolean = True
        Public Property AllowSaveFile As Boolean
    End Class

End Namespace
