Imports System.Runtime.CompilerServices
Imports System.Collections.Concurrent

Partial Public Module ExtensionesDeSaveable

    ' Save-as into a document server, per saveable type (BellaLin registers the dashboard's at start).
    Private ReadOnly CustomSaveAsInDocumentServer As New ConcurrentDictionary(Of Type, Func(Of ISaveable, Boolean))

    Public Sub RegisterCustomSaveAsInDocumentServer(Of T As ISaveable)(saveAs As Func(Of T, Boolean))
        CustomSaveAsInDocumentServer(GetType(T)) = Function(s) saveAs(DirectCast(s, T))
    End Sub

    <Extension> Public Function CanSaveAsInDocumentServer(saveable As ISaveable) As Boolean
        Return saveable IsNot Nothing AndAlso CustomSaveAsInDocumentServer.ContainsKey(saveable.GetType)
    End Function

    ''' <summary>
    ''' Nothing when no save-as into a document server is registered for the saveable's type; else whether it saved.
    ''' </summary>
    <Extension> Public Function SaveAsInDocumentServer(saveable As ISaveable) As Boolean?
        Dim saveAs As Func(Of ISaveable, Boolean) = Nothing
        If saveable Is Nothing OrElse Not CustomSaveAsInDocumentServer.TryGetValue(saveable.GetType, saveAs) Then Return Nothing
        Return saveAs(saveable)
    End Function

    ''' <summary>
    ''' True when the saveable may be closed: unmodified, or the user saves it (Yes) or drops the changes (No).
    ''' Cancel, or a failed save, keeps it open.
    ''' </summary>
    <Extension> Public Function PermisoParaCerrar(saveable As ISaveable) As Boolean
        If Not saveable.HasBeenModified Then Return True
        Select Case UserInteraction.PreguntaCancelable(Language.Literals.AskSaveChanges)
            Case QuestionResult.Yes
                Dim result = saveable.TrySave
                If result.Style = MessageStyle.Ok Then Return True
                UserInteraction.BoxError(result.Message)
                Return False
            Case QuestionResult.No
                Return True
            Case Else
                Return False
        End Select
    End Function

End Module
