' Declares the view and sub-view enumerations for panels. Each is an Integer enum numbered from 0
' in declaration order. Several enums reuse member names such as RenreVo, Sql, General or Table at
' different values, so a number only means something together with its own enum type. The trailing
' comments record the implicit values, and inserting or reordering members changes them.
Namespace Sydadex.Etl.View

#Region "Panels"

    Public Enum PanelDiagramViews
        Diagram ' 0
        RenreVo ' 1
        Sql    ' 2
    End Enum

    Public Enum PanelTablePropertiesViews
        General ' 0
        ExtendedProperties ' 1
        ColumnsExtendedProperties ' 2
    End Enum

    Public Enum PanelNameTableModelViews
        General ' 0
        Columns ' 1
        ShowValues ' 2
    End Enum

    Public Enum PanelSqlTableModelViews
        General ' 0
        Columns ' 1
        ShowValues ' 2
    End Enum

    Public Enum PanelQueryTableModelViews
        General ' 0
        Columns ' 1
        ShowValues ' 2
    End Enum

    ''' <summary>
    ''' RenreVo is 0 here, not 1 as in PanelDiagramViews, because no Diagram member comes before
    ''' it.
    ''' </summary>
    Public Enum PanelTableSizesViews
        RenreVo ' 0
        Sql ' 1
        Data ' 2
    End Enum

    ''' <summary>
    ''' Table is 2 here, while Table in PanelTableSizesSubViews is 0, so map between these enums by
    ''' member name, not by number.
    ''' </summary>
    Public Enum PanelReportView

        RenreVo
        Sql
        Table
        Graph
        Gantt

    End Enum

    Public Enum PanelTableSizesSubViews

        Table
        Chart
        TreeMap

    End Enum

    Public Enum PanelReportPropertiesView

        Definition
        Graph
        Gantt

    End Enum

    Public Enum PanelLoadsHistoryViews

        RenreVo
        Sql
        Data

    End Enum

    ''' <summary>
    ''' LastLoadsChart is 2 and DailySummary is 3, and appending a member after DailySummary leaves
    ''' these values unchanged.
    ''' </summary>
    Public Enum PanelLoadsHistorySubViews

        Table
        Chart
        LastLoadsChart
        DailySummary

    End Enum

    Public Enum PanelActiveTransactionsViews

        RenreVo
        Sql
        Transactions

    End Enum

    ''' <summary>
    ''' Generic is 0, so a variable of this type that has not been assigned holds Generic.
    ''' </summary>
    Public Enum PanelFileStoreViews

        Generic
        Amazon
        Google

    End Enum

    Public Enum PanelEnvironmentViews

        General
        Connections
        FileStores
        Credentials

    End Enum

    ''' <summary>
    ''' Has seven members, running from General at 0 to Assistants at 6.
    ''' </summary>
    Public Enum PanelApiServicePropertiesViews

        General
        Cache
        Authentication
        SearchParameters
        Users
        Catalogs
        Assistants

    End Enum

    Public Enum PanelApiAssistantViews

        General
        Provider

    End Enum

#End Region

End Namespace
