' Ending options; None has no Description, the others carry SQL text.
Imports System.ComponentModel
Public Enum Termination
None
<Description("NO_WAIT")>
NoWait
<Description("ROLLBACK IMMEDIATE")>
RollbackImmediate
End Enum
