''' <summary>
''' Holds scheduler display settings, which default to a month view with items represented by their
''' start and end.
''' </summary>
Public Class SchedulerProperties
    Implements ISchedulerProperties

    Public Property View As SchedulerViewType = SchedulerViewType.Month Implements ISchedulerProperties.View
    Public Property RepresentationMode As SchedulerRepresentationMode = SchedulerRepresentationMode.StartEnd Implements ISchedulerProperties.RepresentationMode
End Class
