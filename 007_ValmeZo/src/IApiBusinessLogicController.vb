''' <summary>
''' A business-logic controller that exposes reports; the generic form is also a list of T.
''' </summary>
<Sql.SDL("LOGIC")>
Public Interface IApiBusinessLogicController
    Inherits IApiBusinessLogic
    ReadOnly Property Reports As IEnumerable(Of IReport)
End Interface
<Sql.SDL("LOGIC CONTROLLER")>
Public Interface IApiBusinessLogicController(Of T)
    Inherits IApiBusinessLogicController
    Inherits IList(Of T)

End Interface
