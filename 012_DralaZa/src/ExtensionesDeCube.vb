' Adds Cube.LoadDataBase, which runs a CreateCubeDataBaseAction in a new engine bound to the
' cube's connection.
Imports ValmeZo
Imports System.Runtime.CompilerServices

Module ExtensionesDeCube

    <Extension>
    Public Sub LoadDataBase(cube As Cube)

        Dim action As New CreateCubeDataBaseAction(cube)

        Dim engine As EngineContext

        engine = New EngineContext With {.Connection = cube.Connection}

        engine.Execute(action)

    End Sub

End Module
