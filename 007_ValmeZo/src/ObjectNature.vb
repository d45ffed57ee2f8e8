''' <summary>
''' Classifies an object as a folder kind (values 1 to 5) or an item kind (values 6 to 17), with 0
''' as Default. Each member gets its description from a Language.Literals entry picked by member
''' name, and every member except Default also names an icon from Images16. The values are written
''' out, so reordering members does not renumber them.
''' </summary>
<Serializable> Public Enum ObjectNature

    ''' <summary>
    ''' Default has a description but no Image attribute, so it has no icon.
    ''' </summary>
    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals._Default))>
    [Default] = 0

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Multivalue))>
    <Image(Images16.FolderAdd)>
    MultiValuefolder = 1

    ''' <summary>
    ''' InfoFolder uses the same Information literal as InfoItem, so the two have the same
    ''' description and differ only in their icons.
    ''' </summary>
    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Information))>
    <Image(Images16.FolderInfo)>
    InfoFolder = 2

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Warning))>
    <Image(Images16.FolderWarning)>
    Warningfolder = 3

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals._New))>
    <Image(Images16.FolderNew)>
    NewFolder = 4

    ''' <summary>
    ''' ObsoleteFolder uses the same Obsolete literal as ObsoleteItem, so only the icons
    ''' FolderForbidden and Forbidden set the two apart.
    ''' </summary>
    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Obsolete))>
    <Image(Images16.FolderForbidden)>
    ObsoleteFolder = 5

    ''' <summary>
    ''' From here on, values 6 to 17 describe items rather than folders.
    ''' </summary>
    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.BusinessItem))>
    <Image(Images16.BusinessItem)>
    BusinessItem = 6

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals._Date))>
    <Image(Images16.DimensionDate)>
    DateItem = 7

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Numerical))>
    <Image(Images16.DimensionNumber)>
    NumericItem = 8

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Information))>
    <Image(Images16.DimensionInfo)>
    InfoItem = 9

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Secondary))>
    <Image(Images16.BallBlueOpacity)>
    SecondaryItem = 10

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Hyperlink))>
    <Image(Images16.Link)>
    HiperlinkItem = 11

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Obsolete))>
    <Image(Images16.Forbidden)>
    ObsoleteItem = 12

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Addition))>
    <Image(Images16.DimensionAddition)>
    AdditionItem = 13

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Substraction))>
    <Image(Images16.DimensionSubstraction)>
    SubstractionItem = 14

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Equal))>
    <Image(Images16.DimensionEqual)>
    EqualItem = 15

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Summary))>
    <Image(Images16.DimensionSummary)>
    SummaryItem = 16

    <Sql.Description(GetType(Language.Literals), NameOf(Language.Literals.Hierarchy))>
    <Image(Images16.DimensionHierarchy)>
    HierarchyItem = 17
End Enum
