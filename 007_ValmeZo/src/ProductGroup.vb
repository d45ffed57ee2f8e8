' Product groups, each with a fixed Spanish display text written in the attribute rather than
' looked up in Literals; None (0) is shown as the not-informed text.
Imports Sydadex.Sql

Public Enum ProductGroup
    <NonTranslatableDescription("No informado")> None
    <NonTranslatableDescription("Herramientas CLI")> CliTool
    <NonTranslatableDescription("Librerías")> Library
    <NonTranslatableDescription("Aplicaciones WPF")> WpfApp
    <NonTranslatableDescription("Aplicaciones internas")> InternalWpfApp
    <NonTranslatableDescription("Servicios API")> ApiService
    <NonTranslatableDescription("Instaladores MSI")> MsiInstaller
    <NonTranslatableDescription("Clientes")> Customer
End Enum
