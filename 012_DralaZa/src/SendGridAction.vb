' Sends an email by posting a JSON body to the mail-send endpoint at Address. Invoke builds the
' request with PostAction and executes it against the same engine. Subject and Content are
' expressions evaluated against the engine when the request is built. Sender and recipients become
' small email/name dictionaries that are serialized into the request's expression data.
Imports ValmeZo, Sydadex.Sql

<SDL("SENDGRID MAIL")>
<Category("Correo electrónico")>
Public Class SendGridAction
    Inherits EngineAction

    Public Property FromAddress As String

    Public Property DisplayName As String

    Public Property Address As Uri = "https://api.sendgrid.com/v3/mail/send".toUri

    Public Property ApiKey As String = "[API KEY]"

    Public Property Subject As IExpression(Of String)

    Public Property ToAddresses As IEnumerable(Of String)

    Public Property CcAddresses As IEnumerable(Of String)

    Public Property BccAddreses As IEnumerable(Of String)

    Public Property Content As IExpression(Of String)

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)
        PostAction(engine).execute(engine)
    End Sub

    Public Function PostAction(engine As EngineContext) As PostAction
        Dim post As New PostAction
        post.Address = Address
        ' The key is sent as a bearer token in the Authorization header.
        post.Authorization = "Bearer " & ApiKey
        post.ContentType = "application/json"
        post.Data = New ExpressionDictionary
        ' Each data value is serialized and wrapped as an expression; Subject is read without a
        ' null check.
        post.Data.Add("subject", ExtensionesDeObject_Sql.SydadexSerialize(Subject.Evaluate(engine)).toExpression)

        Dim [from] = CreateMailDic(FromAddress, DisplayName)

        post.Data.Add("from", ExtensionesDeObject_Sql.SydadexSerialize([from]).toExpression)

        ' With no Content, the body carries no "content" entry. Otherwise it is a one-element list
        ' holding the text/plain value.
        If Content IsNot Nothing Then
            Dim content_ = New Dictionary
            content_.Add("type", "text/plain")
            content_.Add("value", Content.Evaluate(engine))
            ' The "EXPRESSION_LIST " prefix is added to list-valued entries (content here,
            ' personalizations below) and not to the single-object subject and from values.
            post.Data.Add("content", ("EXPRESSION_LIST " & ExtensionesDeObject_Sql.SydadexSerialize(New List(Of Dictionary)({content_}))).toExpression)
        End If

        ' To, cc and bcc each go into their own personalization entry. For example, ToAddresses
        ' {"a@x"} and CcAddresses {"b@x"} give [{to:[{email:a@x}]},{cc:[{email:b@x}]}].
        Dim personalizations As New List(Of Dictionary)

        Dim [to] = New Dictionary
        Dim cc = New Dictionary
        Dim bcc = New Dictionary

        If ToAddresses IsNot Nothing Then
            [to].Add("to", ToAddresses.Select(Of Dictionary)(Function(x) CreateMailDic(x)).ToList())
            personalizations.Add([to])
        End If

        If CcAddresses IsNot Nothing Then
            cc.Add("cc", CcAddresses.Select(Of Dictionary)(Function(x) CreateMailDic(x)).ToList())
            personalizations.Add(cc)
        End If

        If BccAddreses IsNot Nothing Then
            bcc.Add("bcc", BccAddreses.Select(Of Dictionary)(Function(x) CreateMailDic(x)).ToList())
            personalizations.Add(bcc)
        End If

        ' When all three recipient lists are Nothing, "personalizations" is left out of the body
        ' entirely.
        If personalizations.Count <> 0 Then
            post.Data.Add("personalizations", ("EXPRESSION_LIST " & ExtensionesDeObject_Sql.SydadexSerialize(personalizations)).toExpression)
        End If

        Return post
    End Function

    Private Function CreateMailDic(address As String, Optional name As String = Nothing) As Dictionary
        Dim d = New Dictionary
        d.Add("email", address)
        ' The "name" key appears only when a name is given, so recipient entries carry "email"
        ' alone.
        If name IsNot Nothing Then
            d.Add("name", name)
        End If
        Return d
    End Function

End Class
