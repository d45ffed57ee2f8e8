' Runs a procedure's child procedures, starting from a given one, as an interactive action on the
' parent's project.
Imports System.Runtime.CompilerServices
Imports Sydadex.Etl.View

Namespace Sydadex.Etl
Module ExtensionesDeProcedimiento

    <Extension> Public Sub ExecuteChildrenProceduresFrom(parent As ProcedureStatementInfo, from As ProcedureStatementInfo)
        Dim act As New ExecuteChildrenProceduresAction(parent, from)
        ' The action object is built even for a null parent, but it only runs when there is a
        ' parent, since the project comes from it.
        If parent IsNot Nothing Then
            parent.Project.ExecuteInteractive(act)
        End If
    End Sub

End Module
End Namespace
