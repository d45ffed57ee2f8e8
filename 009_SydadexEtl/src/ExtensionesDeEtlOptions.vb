Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl
Public Module ExtensionesDeEtlOptions

    ''' <summary>
    ''' Rejects square brackets in any date-column name that is set; null or empty names are
    ''' skipped. Checks run in a fixed order and return the first failure. When all pass, the result
    ''' has an empty message and the success style.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function CheckFields(options As IEtlOptions) As Common.ExecutionResult
        If options.InsertedDateColumnName.IsNotNullOrEmpty AndAlso options.InsertedDateColumnName.ContainsAny({"["c, "]"c}) Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheInsertDateColumnIsNotValid, Common.MessageStyle.ErrorStyle)
        End If
        If options.UpdatedDateColumnName.IsNotNullOrEmpty AndAlso options.UpdatedDateColumnName.ContainsAny({"["c, "]"c}) Then
            ' Only this check also shows a message box before returning its result.
            UserInteraction.Box(ValmeZo.Language.Literals.TheNameOfTheUpdateDateColumnIsNotValid)
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheUpdateDateColumnIsNotValid, Common.MessageStyle.ErrorStyle)
        End If
        If options.DeletedDateColumnName.IsNotNullOrEmpty AndAlso options.DeletedDateColumnName.ContainsAny({"["c, "]"c}) Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheDeleteDateColumnIsNotValid, Common.MessageStyle.ErrorStyle)
        End If
        If options.StartDateColumnName.IsNotNullOrEmpty AndAlso options.StartDateColumnName.ContainsAny({"["c, "]"c}) Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheStartDateColumnIsNotValid, Common.MessageStyle.ErrorStyle)
        End If
        If options.EndDateColumnName.IsNotNullOrEmpty AndAlso options.EndDateColumnName.ContainsAny({"["c, "]"c}) Then
            Return New Common.ExecutionResult(ValmeZo.Language.Literals.TheNameOfTheEndDateColumnIsNotValid, Common.MessageStyle.ErrorStyle)
        End If

        Return New Common.ExecutionResult(String.Empty, Common.MessageStyle.SuccessStyle)
    End Function
End Module
End Namespace
