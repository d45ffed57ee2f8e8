Imports System.IO
Imports System.Net.Http
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

''' <summary>
''' Definition of either one report file or a directory whose Items are child definitions. When
''' SaveUrl or DeleteUrl is set, saving or deleting goes to a web service instead of the disk.
''' </summary>
Public Class ReportDefinition
    Inherits ServerFileDefinition
    Implements IReportDefinition
    'Allow directory
    Implements IWithItems(Of IReportDefinition)

    Private _Items As IEnumerable(Of IReportDefinition)

    Public Property Items As IEnumerable(Of IReportDefinition) Implements IWithItems(Of IReportDefinition).Items
        Set(value As IEnumerable(Of IReportDefinition))
            ' Each child gets this definition as Parent before the list is stored. A Nothing
            ' value is stored as Nothing and sets no parents.
            value.EmptyIfNull.ForEach(Sub(rep As ServerFileDefinition) rep.Parent = Me)
            _Items = value
        End Set
        Get
            Return _Items
        End Get
    End Property

    ''' <summary>
    ''' En vez de ir sobre disco, llama a un servicio web HTTP para hacer el save
    ''' </summary>
    Public Property SaveUrl As Uri

    ''' <summary>
    ''' En vez de ir sobre disco, llama a un servicio web HTTP para hacer el delete
    ''' </summary>
    Public Property DeleteUrl As Uri

    <JsonIgnore>
    Private ReadOnly Property IReportDefinition_Localizator As String Implements IReportDefinition.Localizator
        Get
            Return Location?.Localizator
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean Implements IReportDefinition.IsReadOnly
        Get
            ' A file location decides read-only by itself. Any other location is writable only
            ' when SaveUrl is set.
            If TypeOf Location Is FileLocation Then
                Return DirectCast(Location, FileLocation).IsReadOnly
            Else
                Return Me.SaveUrl Is Nothing
            End If
        End Get
    End Property

    <JsonIgnore>
    Public Overrides ReadOnly Property AllowDelete As Boolean
        Get
            Dim baseDelete = MyBase.AllowDelete
            ' Deleting is allowed when the base class allows it or when a DeleteUrl exists,
            ' because Delete then posts to that URL.
            Return baseDelete OrElse DeleteUrl IsNot Nothing
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(dir As IDirectoryLocation)
        MyBase.New(dir)
        Me.BuildItems(dir)
    End Sub

    Public Sub New(file As FileLocation)
        MyBase.New(file)
        Me.Name = file.NameWithoutExtension
    End Sub

    ''' <summary>
    ''' Cuando saltará, podremos cancelar si no le das el password,
    ''' indicar un password con e.Password
    ''' </summary>
    Public Shared Event AskReportPasswordEvent(definition As ReportDefinition, e As AskPasswordEventArgs)

    ''' <summary>
    ''' UserCancelledException, BadPasswordException and UserAcceptedException are rethrown
    ''' unchanged so that callers can tell them apart. Every other failure is wrapped in an
    ''' OpeningReportException that carries this definition.
    ''' </summary>
    Public Function ReadDocument() As Dashboard
        Try
            Dim text As String = Nothing
            Dim report As Dashboard = Nothing

            SessionInformation.Add(
                "ReadDashboard",
                Sub()
                    text = Me.ReadTextWithPasswordIfNeeded()
                End Sub)

            SessionInformation.Add(
                "CronoDeserializeDashboard",
                Sub()
                    report = text?.CronoDeserialize(Of Dashboard)
                End Sub)

            report.ReportDefinition = Me
            report.ForceInitialization()
            Return report
        Catch ex As UserCancelledException
            Throw
        Catch ex As BadPasswordException
            Throw
        Catch ex As UserAcceptedException
            Throw
        Catch ex As Exception
            Throw New OpeningReportException(Me, ex)
        End Try
    End Function

    Private Function ReadTextWithPasswordIfNeeded() As String
        Dim text = Me?.ReadAllText

        ' The password event is raised only for encrypted text. Plain text is returned exactly
        ' as it was read.
        If text.IsEncrypted Then
            Dim e As New AskPasswordEventArgs

            RaiseEvent AskReportPasswordEvent(Me, e)

            ' A handler sets Cancel to abort the open. ReadDocument passes the resulting
            ' UserCancelledException through without wrapping it.
            If e.Cancel Then
                Throw New UserCancelledException
            End If

            ' Cambie por lines para contabilizar los retornos de carro de cambio de linea
            ' Cambie por Join (saca los cambios linea) por los posibles blancos incrustados
            text = text.RemoveYamlHeader.TrimAllWhitespace
            text = text.Lines.Join(String.Empty).Decrypt(e.Password)
        End If
        Return text
    End Function

    ''' <summary>
    ''' With a DeleteUrl, the serialized definition is posted to that URL and the base Delete is
    ''' not called.
    ''' </summary>
    Public Overrides Sub Delete()
        If Me.DeleteUrl IsNot Nothing Then
            Me.DeleteUrl.HttpPost(Me.CronoSerialize)
        Else
            MyBase.Delete()
        End If
    End Sub

End Class
