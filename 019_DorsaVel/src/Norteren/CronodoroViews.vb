' Names four Cronodoro views: dedication commits, issues, repositories and logs.
Namespace Norteren
Public Enum CronodoroViews
    DedicationCommits
    Issues
    Repositories
    Logs
End Enum
End Namespace
