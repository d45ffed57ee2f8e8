' Two save targets. Local is member zero and so the default.
Imports ValmeZo.Language.Literals
Imports ValmeZo.Language

Public Enum SaveMode
    Local
    Server
End Enum
