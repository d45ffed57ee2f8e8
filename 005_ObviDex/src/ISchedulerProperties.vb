Imports Sydadex.Sql
Imports ValmeZo
Imports ValmeZo.Language
''' <summary>
''' Defines the way scheduler represents the Value on the report. It’s a client setting, not a value stored in the report definition
''' SingleDate draws the query value in the Scheduler addressing the Value to the graphic control
''' StartEnd draws two values,: query value to start date and (start date + query value) to end date.
''' </summary>
<SDL("SCHEDULER PROPERTIES", SerializationModes.Client)>
Public Interface ISchedulerProperties
    ''' <summary>
    ''' Set by the client and not stored in the report definition.
    ''' </summary>
    Property RepresentationMode As SchedulerRepresentationMode
    Property View As SchedulerViewType
End Interface

''' <summary>
''' SingleDate is 0, so an unset mode draws a single date.
''' </summary>
Public Enum SchedulerRepresentationMode
    <Description(GetType(Literals), NameOf(Literals.SingleDate))>
    SingleDate
    <Description(GetType(Literals), NameOf(Literals.StartAndEnd))>
    StartEnd
End Enum

''' <summary>
''' FullWeek takes its label from Literals.CompleteWeek, and WorkWeek from Literals.Workweek.
''' The labels do not match the member names. Day is 0 and is the default.
''' </summary>
Public Enum SchedulerViewType
    <Description(GetType(Literals), NameOf(Literals.Day))>
    Day
    <Description(GetType(Literals), NameOf(Literals.Week))>
    Week
    <Description(GetType(Literals), NameOf(Literals.Month))>
    Month
    <Description(GetType(Literals), NameOf(Literals.Workweek))>
    WorkWeek
    <Description(GetType(Literals), NameOf(Literals.Timeline))>
    Timeline
    <Description(GetType(Literals), NameOf(Literals.CompleteWeek))>
    FullWeek
End Enum
