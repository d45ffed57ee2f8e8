Imports Sydadex.Sql

''' <summary>
''' Scheduler views with written values 0 to 5 and descriptions from Literals. WorkWeek (3) and
''' FullWeek (5) come after Month (2), so the values do not follow the span of the view.
''' </summary>
<Serializable> Public Enum SchedulerViewType

    <Description(GetType(Language.Literals), NameOf(Language.Literals.Day))> Day = 0
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Week))> Week = 1
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Month))> Month = 2
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Workweek))> WorkWeek = 3
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Timeline))> Timeline = 4
    ''' <summary>
    ''' FullWeek takes its description from the CompleteWeek literal.
    ''' </summary>
    <Description(GetType(Language.Literals), NameOf(Language.Literals.CompleteWeek))> FullWeek = 5

End Enum
