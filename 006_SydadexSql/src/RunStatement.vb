''' <summary>
''' A RUN action statement that keeps the job's text as its file name and writes it back as RUN
''' followed by that serialized name.
''' </summary>
Public Class RunStatement : Inherits ActionStatement

    Public ReadOnly FileName As String

    Friend Sub New(ByVal job As StringValue)
        MyBase.New(InstructionType.Run)
        FileName = job.Text
    End Sub

    Friend Overrides Function RenreVoCode(ByVal config As Config) As SqlString
        Return String.Format("RUN {0}", FileName.SydadexSerialize())
    End Function

End Class
