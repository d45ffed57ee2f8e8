' Scheduler settings: the representation mode and the view type.
Imports Sydadex.Sql

<SDL("SCHEDULER PROPERTIES", Sydadex.Sql.SerializationModes.Detailed)> Public Interface ISchedulerProperties
    Property RepresentationMode As SchedulerRepresentationMode
    Property View As SchedulerViewType
End Interface
