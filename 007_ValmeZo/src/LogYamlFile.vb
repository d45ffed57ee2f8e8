' A YAML-backed log entry whose typed properties read and write named keys through GetString,
' GetValue and AddYamlValue. Message and Author are computed from ordered lists of fallback
' sources. CommitMessage adds the optional Status to Message. Save records the target path inside
' the content before writing it. SaveAndCommit runs Save and then hands the written file to
' SydadexAudit.
Imports System.Xml.Linq


Public Class LogYamlFile
    Inherits YamlFile

    Sub New(content As String)
        MyBase.New(content)
    End Sub

    Sub New(file As IO.FileInfo)
        MyBase.New(file)
    End Sub

    Public Property Message As String

        Get

            ' Candidates are listed in priority order: the stored Message key, then Title, then
            ' the DefaultMessage constant.
            Return New Func(Of String)() {
                    Function() GetString("Message"),
                    Function() Title,
                    Function() DefaultMessage
                }.Coalesce()

        End Get
        Set(value As String)
            AddYamlValue("Message", value)
        End Set

    End Property

    Public ReadOnly Property CommitMessage As String
        Get
            Const div = "#"
            ' With no Status stored, the commit text is just Message. Otherwise, a Message of
            ' "Build ok" becomes "Build ok #" followed by the status name.
            If Status Is Nothing Then Return Message
            Return $"{Message} {div}{Status.Value.ToString}"
        End Get
    End Property

    Public Const DefaultAuthor As String = "Norteren PM"
    Public Const DefaultMessage = "No message"

    Public Property Author As String
        Get
            ' Priority order is the stored Author, then ProjectName, then ComputerName, then
            ' DefaultAuthor.
            Return New Func(Of String)() {
                    Function() GetString("Author"),
                    Function() ProjectName,
                    Function() ComputerName,
                    Function() DefaultAuthor
                }.Coalesce()
        End Get
        Set(value As String)
            Me.AddYamlValue("Author", value)
        End Set
    End Property

    Public Property Title As String
        Get
            Return GetString("Title")
        End Get
        Set(value As String)
            AddYamlValue("Title", value)
        End Set
    End Property

    Public Property ProjectName As String
        Get
            Return GetString("ProjectName")
        End Get
        Set(value As String)
            AddYamlValue("ProjectName", value)
        End Set
    End Property

    Public Property ComputerName As String
        Get
            Return GetString("ComputerName")
        End Get
        Set(value As String)
            AddYamlValue("ComputerName", value)
        End Set
    End Property

    Public ReadOnly Property Status As ExecutionStatus?
        Get
            ' This is Nothing when the Status key is absent, which is what lets CommitMessage skip
            ' the "#" suffix.
            Return GetValue(Of ExecutionStatus?)("Status", Nothing)
        End Get
    End Property

    Public Function LogToHtml() As XElement
        Return Me.ToString.LogToHtml
    End Function

    Public Sub SaveAndCommit(file As IO.FileInfo)

        ' Saving comes first so that the audit commit finds the file already written, with the
        ' LogFile key included.
        Me.Save(file)

        SydadexAudit.TryCommitSydadexAudit(file)

    End Sub

    Public Sub Save(file As IO.FileInfo)

        ' The path is added before serialising, so the written text contains its own full file
        ' name. Saving the same object again overwrites that key.
        Me.AddYamlValue("LogFile", file.FullName)
        ' The folder must exist before WriteText, otherwise writing into a new directory would
        ' fail.
        file.Directory.CreateIfNotExists
        file.WriteText(Me.ToString)

    End Sub

    Public Sub RemoveYamlValue(key As String)
        Dictionary.RemoveYamlValue(key)
    End Sub

End Class
