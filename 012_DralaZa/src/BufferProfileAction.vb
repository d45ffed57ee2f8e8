' Handles one profile. It fetches the profile's state from the API and gathers every row marked
' Publish from its Excel tables, then shuffles them. Unless in test mode, it trims the list to the
' free room in the profile's queue, and it then runs one BufferStatusUpdateAction per remaining
' row.
Imports Crono
Imports ValmeZo
Imports ValmeZo.ExtensionesDeUri
Imports Sydadex.Sql

Public Class BufferProfileAction
    Inherits EngineAction

    Public Property Buffer As BufferAction
    Public Property Profile As BufferProfile

    Public Sub New(buffer As BufferAction, profile As BufferProfile)
        Me.Buffer = buffer
        Me.Profile = profile
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)

        If Profile.TableNames Is Nothing Then Throw New NullReferenceException(Language.Literals.AllProfilesMustInformTableNamesToPublish)

        Logger.WriteLine(String.Format(Language.Literals.VerifyingProfileColonParameter, Profile.Description))

        Dim info = Buffer.GetServiceUri($"1/profiles/{Profile.Id}.json", Logger).DownloadString(0)
        ' Info must be set before the queue check below, since UpdatesQueued reads its pending
        ' count.
        Profile.Info = ValmeZo.ExtensionesDeString.JsonDeserialize(Of BufferProfileInfo)(info)

        Dim statusUpdates As New List(Of BufferStatusUpdate)
        For Each tableName In Profile.TableNames
            Logger.WriteLine(String.Format(Language.Literals.ReadingExcelTableColonParameter, tableName))
            Dim table = Buffer.ExcelFile.ReadExcelTable(tableName, Buffer.Driver)
            Dim readed = table.CronoDeserializeList(Of BufferStatusUpdate)()
            statusUpdates.AddRange(readed.Where(Function(s) s.Publish))
        Next

        Logger.WriteLine(String.Format(Language.Literals.ParameterReadMessages, statusUpdates.Count))

        ' Shuffling before trimming means a partial fill takes a random subset rather than the
        ' first rows of the first table.
        statusUpdates.Shuffle()

        If Not Buffer.Test Then

            If Profile.UpdatesQueued >= Profile.QueueSize Then
                Logger.WriteLine(Language.Literals.QueueFullNoAdditionalMessageWillBeLoaded)
                statusUpdates.Clear()
            ElseIf Profile.UpdatesQueued + statusUpdates.Count > Profile.QueueSize Then
                Dim neededToFill = Profile.QueueSize - Profile.UpdatesQueued
                statusUpdates = statusUpdates.Take(neededToFill).ToList
                Logger.WriteLine(String.Format(Language.Literals.ParameterMessagesWillBeEnqueueToFillTheQueue, neededToFill))
            End If

        End If

        For Each statusUpdate In statusUpdates
            engine.Execute(New BufferStatusUpdateAction(Buffer, Profile, statusUpdate))
        Next

    End Sub

End Class
