' Validates the date column names held in ETL options and returns an error result for the first
' invalid one. Names are checked in this order: insert, update, delete, start, end. A non-empty
' name that contains what ContainsAny finds for "[]" is rejected. A null or empty name is skipped,
' and if none fails, a success result with an empty message is returned.
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl
Public Module ExtensionesDeEtlOptions

    <Runtime.CompilerServices.Extension>
    Public Function CheckFields(options As IEtlOptions) As Common.ExecutionResult
        If options.InsertedDateColumnName.IsNotNullOrEmpty AndAlso options.InsertedDateColumnName.ContainsAny("[]") Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheInsertDateColumnIsNotValid, Sql.MessageStyle.ErrorStyle)
        End If
        If options.UpdatedDateColumnName.IsNotNullOrEmpty AndAlso options.UpdatedDateColumnName.ContainsAny("[]") Then
            ' Only the update column check also shows a message box to the user before returning
            ' its error result.
            UserInteraction.Box(ValmeZo.Language.Literals.TheNameOfTheUpdateDateColumnIsNotValid)
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheUpdateDateColumnIsNotValid, Sql.MessageStyle.ErrorStyle)
        End If
        If options.DeletedDateColumnName.IsNotNullOrEmpty AndAlso options.DeletedDateColumnName.ContainsAny("[]") Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheDeleteDateColumnIsNotValid, Sql.MessageStyle.ErrorStyle)
        End If
        If options.StartDateColumnName.IsNotNullOrEmpty AndAlso options.StartDateColumnName.ContainsAny("[]") Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheStartDateColumnIsNotValid, Sql.MessageStyle.ErrorStyle)
        End If
        If options.EndDateColumnName.IsNotNullOrEmpty AndAlso options.EndDateColumnName.ContainsAny("[]") Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheEndDateColumnIsNotValid, Sql.MessageStyle.ErrorStyle)
        End If

        Return New Common.ExecutionResult(String.Empty, Sql.MessageStyle.SuccessStyle)
    End Function
End Module
End Namespace
