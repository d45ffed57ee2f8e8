' Members are named exactly as SQL Server SERVERPROPERTY property names, so a member's name can
' serve as that property argument. Only Collation, Edition, ProductLevel, ProductVersion and
' ServerName have descriptions from Literals.
Imports Sydadex.Sql

''' <summary>
''' The 53 members run alphabetically with implicit values from 0 (BuildClrVersion) to 52
''' (SuspendedDatabaseCount), so inserting a name renumbers every member after it.
''' </summary>
Public Enum ServerProperty
    BuildClrVersion
    ''' <summary>
    ''' Collation takes its description from the ServerCollation literal.
    ''' </summary>
    <Description(GetType(Language.Literals), NameOf(Language.Literals.ServerCollation))> Collation
    CollationID
    ComparisonStyle
    ComputerNamePhysicalNetBIOS
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Edition))> Edition
    EditionID
    EngineEdition
    FilestreamConfiguredLevel
    FilestreamEffectiveLevel
    FilestreamShareName
    HadrManagerStatus
    InstanceDefaultBackupPath
    InstanceDefaultDataPath
    InstanceDefaultLogPath
    InstanceName
    IsAdvancedAnalyticsInstalled
    IsBigDataCluster
    IsClustered
    IsExternalAuthenticationOnly
    IsExternalGovernanceEnabled
    IsFullTextInstalled
    IsHadrEnabled
    IsIntegratedSecurityOnly
    IsLocalDB
    IsPolyBaseInstalled
    IsServerSuspendedForSnapshotBackup
    IsSingleUser
    IsTempDbMetadataMemoryOptimized
    IsXTPSupported
    LCID
    LicenseType
    MachineName
    NumLicenses
    PathSeparator
    ProcessID
    ProductBuild
    ProductBuildType
    <Description(GetType(Language.Literals), NameOf(Language.Literals.ProductLevel))> ProductLevel
    ProductMajorVersion
    ProductMinorVersion
    ProductUpdateLevel
    ProductUpdateReference
    ProductUpdateType
    <Description(GetType(Language.Literals), NameOf(Language.Literals.ProductVersion))> ProductVersion
    ResourceLastUpdateDateTime
    ResourceVersion
    <Description(GetType(Language.Literals), NameOf(Language.Literals.ServerName))> ServerName
    SqlCharSet
    SqlCharSetName
    SqlSortOrder
    SqlSortOrderName
    SuspendedDatabaseCount
End Enum
