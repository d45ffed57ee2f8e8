' Extension methods that drive saving for ISaveable objects. TrySave is the core step: it checks
' CanSave, runs OnBeforeSave, then either delegates to CustomSave or writes FileContent to
' SaveLocation, and then runs OnAfterSave. Any exception from the write is turned into an error
' ExecutionResult. Save wraps TrySave and raises a SydadexException on failure, and SaveAs assigns
' the new location before going through Save.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeSaveable

    <Extension> Public Function Save(saveable As ISaveable) As Boolean

        ' The session item records the start of the save; its EndTime is stamped after TrySave
        ' whether it succeeded or not.
        Dim si As SessionInformationItem = SessionInformation.Add("Save")

        Dim result As ExecutionResult = saveable.TrySave
        si.EndTime = Date.Now
        ' This method returns True or throws. Failures surface as a SydadexException built from
        ' the result's message and exception.
        If result.Style = MessageStyle.Ok Then
            Return True
        Else
            Throw New SydadexException(result.Message, result.Exception, False)
        End If

    End Function

    <Extension> Public Function TrySave(saveable As ISaveable) As ExecutionResult

        If saveable.CanSave Then
            ' OnBeforeSave runs outside the Try, so an exception it throws propagates instead of
            ' becoming an ExecutionResult.
            saveable.OnBeforeSave()
            Try
                If TypeOf saveable Is ICustomSaveable Then
                    saveable.Cast(Of ICustomSaveable).CustomSave()
                Else
                    saveable.SaveLocation.WriteText(saveable.FileContent())
                End If
                saveable.OnAfterSave()
                Return New ExecutionResult(String.Empty, MessageStyle.Ok)
            Catch ex As Exception
                Return New ExecutionResult(String.Format(Language.Literals.CouldNotSaveFileParameterColonParameter, saveable.ActualLocation?.FileName, ex.Message), ex)
            End Try
        Else
            Return New ExecutionResult(Language.Literals.FileToSaveNotSpecified, MessageStyle.Error)
        End If

    End Function

    <Extension> Public Function SaveAs(saveable As ISaveableAs, location As FileLocation) As Boolean
        If location Is Nothing Then Return False
        ' The location must be assigned before CanSave, because for non-custom saveables CanSave
        ' only checks that SaveLocation is set.
        saveable.SaveLocation = location
        If Not saveable.CanSave() Then Return False
        saveable.OnBeforeSaveAs()
        If Not saveable.Save() Then Return False
        ' The document server is updated only after a successful save.
        location.UpdateAndSaveDocumentServer()
        Return True
    End Function

    <Extension> Public Function HasBeenModified(saveable As ISaveable) As Boolean
        ' AndAlso binds tighter than OrElse. The result is True when there is no location, or when
        ' the file exists and its text differs from FileContent; a location whose file does not
        ' exist gives False.
        Return saveable.ActualLocation Is Nothing OrElse saveable.ActualLocation.Exists AndAlso Not saveable.ActualLocation.ReadAllText.Equals(saveable.FileContent)
    End Function

    <Extension> Public Function ContainsErrorWhichPreventsSave(saveable As ISaveable) As Boolean
        Try
            ' Any exception while building the content counts as an error that blocks saving, the
            ' same as null content.
            Return saveable.FileContent Is Nothing
        Catch ex As Exception
            Return True
        End Try
    End Function

    <Extension> Private Function CanSave(saveable As ISaveable) As Boolean
        If TypeOf saveable Is ICustomSaveable Then
            Return saveable.Cast(Of ICustomSaveable).CanSave()
        Else
            Return saveable.SaveLocation IsNot Nothing
        End If
    End Function

    <Extension> Public Function ActualLocation(saveable As ISaveable) As FileLocation
        ' Saveables without a save location report their read location instead.
        If TypeOf saveable Is ISaveableWithoutSaveLocation Then
            Return saveable.Cast(Of ISaveableWithoutSaveLocation).ReadLocation
        Else
            Return saveable.SaveLocation
        End If
    End Function

End Module
