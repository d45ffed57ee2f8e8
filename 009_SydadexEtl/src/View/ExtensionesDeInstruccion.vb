' Turns a parsed SQL instruction into UI commands for a project. SingleCommandWithSubCommands
' builds one parent Comando, labelled with the instruction's first rendered line, and attaches the
' lazily produced sequence from Commands. Each action is a closure over the instruction and
' project, so nothing runs against the database until a command is invoked.
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports ValmeZo.Language

Namespace Sydadex.Etl.View

    Friend Module ExtensionesDeInstruccion

        <System.Runtime.CompilerServices.Extension()>
        Public Function SingleCommandWithSubCommands(i As IInstruccion, p As Proyecto) As Comando

            Dim s As String = Nothing

            ' If RenreVo throws, the label falls back to the main identifier's full name. An empty
            ' line list instead yields Nothing without reaching the catch.
            Try
                s = i.RenreVo().Lineas().FirstOrDefault()?.TrimEndWhitespaces()

            Catch ex As Exception
                s = i.MainIdentifier?.FullName
            End Try

            Return New Comando(s, Commands(i, p))
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Iterator Function Commands(i As IInstruccion, p As Proyecto) As IEnumerable(Of Comando)

            ' Execute always comes first and Show diagram last. A CREATE PROCEDURE adds one entry
            ' and a SELECT adds three, so the sequence holds 2, 3 or 5 commands.
            Yield New Comando(Literals.Execute,
                              Sub()
                                  p.ExecuteNonQuery(i.RenreVo())
                              End Sub)

            If i.Type = InstructionType.CreateProcedure Then
                Yield New Comando("DROP PROCEDURE",
                                  Sub()
                                      p.ExecuteNonQuery($"DROP PROCEDURE {i.MainIdentifier.FullName}")
                                  End Sub)
            End If


            If i.Type = InstructionType.SelectStatement Then
                Yield New Comando("SELECT TOP 1000",
                                  Sub()
                                      p.ExecuteQuery($"SELECT TOP 1000 * {i.RenreVo}")
                                  End Sub)

                Yield New Comando("SELECT count(*)",
                                  Sub()
                                      p.ExecuteQuery($"SELECT count(*) {i.RenreVo}")
                                  End Sub)

                Yield New Comando(Literals.StatisticsOfTheResult,
                                  Sub()
                                      PanelDataTableStatistics.ShowDialog(i, p.CreateEngineContext())
                                  End Sub)
            End If


            Yield New Comando(Literals.ShowDiagram,
                                  Sub()
                                      VentanaBase.MostrarVentana(New PanelDiagram(i, p))
                                  End Sub)

        End Function

    End Module

End Namespace
