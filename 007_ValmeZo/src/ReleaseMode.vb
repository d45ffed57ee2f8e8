Imports Sydadex.Sql

''' <summary>
''' Release channels with fixed display texts; None (0) is shown as Development, and Historic alone
''' has no description.
''' </summary>
Public Enum ReleaseMode
    <NonTranslatableDescription("Development")> None
    <NonTranslatableDescription("Standard Release")> Squirrel
    <NonTranslatableDescription("MSI Release")> MSI
    <NonTranslatableDescription("Nuget Release (for web apps)")> WebNuget
    <NonTranslatableDescription("Nuget Release")> Nuget
    Historic
End Enum
