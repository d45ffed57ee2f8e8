Imports Sydadex.Sql

''' <summary>
''' Scheduler entries shown as a single date (0) or as a start and end (1).
''' </summary>
<Serializable> Public Enum SchedulerRepresentationMode

    <Description(GetType(Language.Literals), NameOf(Language.Literals.SingleDate))> SingleDate = 0
    <Description(GetType(Language.Literals), NameOf(Language.Literals.StartAndEnd))> StartEnd = 1
End Enum
