' Declares AnalysisFlavor as an IAnalysisFlavor implementation with no members of its own.
Imports ValmeZo.Modelo
Imports RenreVo
Imports RenreVo.DralaZa
Imports System.Data.SqlClient
Imports System.Text.Json.Serialization

Public Class AnalysisFlavor
    Implements IAnalysisFlavor

End Class
