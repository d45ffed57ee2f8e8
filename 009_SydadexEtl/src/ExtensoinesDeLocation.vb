' Gives a Sydadex.Sql.Location a readable description: the file's full name and line number
' formatted together, or "???" when no file is attached.
Imports ValmeZo.Language

Namespace Sydadex.Etl
Public Module ExtensoinesDeLocation

    <System.Runtime.CompilerServices.Extension()>
    Public Function Descripcion(location As Sydadex.Sql.Location)
        If location.File IsNot Nothing Then
            Return String.Format(Literals.ParameterParenthesesLineParameter, location.File.FullName, location.LineNumber)
        Else
            Return "???"
        End If
    End Function

End Module
End Namespace
