' Declares further view enums for the table preview info control, the SDL editor,
' VistasPanelProyecto and tab closing, each numbered from 0 in declaration order.
Namespace Sydadex.Etl.View

    Public Enum TablePreviewInfoControlViews
        Code
        Values
        LastsLoads
    End Enum

    Public Enum SDLEditorViews
        SQL
        SDL
    End Enum

    Public Enum VistasPanelProyecto

        General
        Declarations
        EtlOptions
        DataSources
        Catalogs
        MainRibonBotonViews

    End Enum

    Public Enum TabCloseMode
        Specific
        AllSaved
        AllTemporal
        All
    End Enum

End Namespace
