' Lists the four ways procedures can be shown, each labelled through a Description attribute
' naming a Language.Literals entry.
Imports Sydadex.Sql
Public Enum ProceduresViewMode
    <Description(GetType(Language.Literals), "ShowProcedureList")> ProcedureList
    <Description(GetType(Language.Literals), "ShowCallFlowOfTheMainProcedures")> Workflow
    <Description(GetType(Language.Literals), "ShowProjectFiles")> FileList
    <Description(GetType(Language.Literals), "Connection")> ByConnection
End Enum
