' Generates a static copy of a site by crawling it from its parameterless routes, rendering each
' page through a SiteRouter and writing the result under OutputDirectory. Invoke checks the
' parameters, builds RouteServer, copies the resource directories and then calls
' CreateStaticDocuments. That method seeds the queue through EnqueueUrl and drains it with
' CreateDocument, which enqueues every new relative link it finds. ConversionDictionary acts as
' the visited set, and BrokenLinks, ExternalLinks and the queue feed the statistics that
' ActualizarInfo writes to GenerationInfo.html. When OutputBucket is set, the finished directory
' is uploaded at the end.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

<SDL("CREATE STATIC WEB"), Category("Web")>
Public Class CreateStaticWebAction
    Inherits EngineAction

    ''' <summary>
    ''' Directory with the definitions of the project
    ''' </summary>
    Public Property Site As DirectoryInfo

    Public Property OutputDirectory As DirectoryInfo

    ''' <summary>
    ''' No es nothing si lo subimos a S3
    ''' </summary>
    Public Property OutputBucket As AmazonS3BucketPath
    ''' <summary>
    ''' Once ConversionDictionary holds this many entries, EnqueueUrl adds no more URLs, so pages
    ''' not seen by then are neither queued nor generated.
    ''' </summary>
    Public Property MaxPages As Integer = 100000

    ''' <summary>
    ''' Url completa, URL normalizada
    ''' </summary>
    Friend ReadOnly ConversionDictionary As New StringDictionary(Of String)
    ''' <summary>
    ''' Holds pages still to render; items are added in CreateDocument while the loop drains it, so
    ''' pages are processed in discovery order.
    ''' </summary>
    Private ReadOnly Queue As New Queue(Of QueueItem)
    ''' <summary>
    ''' Keeps repeats on purpose, because ActualizarInfo reports how many times each distinct broken
    ''' URL occurred.
    ''' </summary>
    Private ReadOnly BrokenLinks As New List(Of String)
    ''' <summary>
    ''' Every absolute URI found in any page, repeats included; the statistics count its
    ''' occurrences.
    ''' </summary>
    Private ReadOnly ExternalLinks As New List(Of Uri)

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Both checks run before anything touches the disk; OutputDirectory also fixes where
        ' GenerationInfoFile lives.
        If Me.OutputDirectory Is Nothing Then Throw New ArgumentNullException(String.Format(Language.Literals.OutputFolderNotSpecifiedParameterBetweenParentheses, NameOf(OutputDirectory)))
        If Me.Site Is Nothing Then Throw New ArgumentNullException(String.Format(Language.Literals.PageToGenerateNotSpecifiedParameter, NameOf(Site)))

        ' Must exist before CreateStaticDocuments, since EnqueueUrl and CreateDocument resolve
        ' every URL through it.
        Me.RouteServer = New SiteRouter(Me.Site)

        Me.OutputDirectory.CreateIfNotExists()

        ' A placeholder is written so the file exists from the start; ActualizarInfo overwrites
        ' it, but leaves it as is when no page was ever queued.
        Me.GenerationInfoFile.CreateIfNotExists()
        Me.GenerationInfoFile.WriteText("<html/>")

        'We copy everything. We gona overwrite with the generation of pages.
        For Each resourcesDirectory In Me.Site.GetResourcesDirectories
            resourcesDirectory.CopyResourcesDirectoryTo(Me.OutputDirectory)
        Next

        'Fill the queue with parameterless static pages or resources
        Me.CreateStaticDocuments(engine, Me.Logger)

        ' Runs only after every page is written, so the upload includes the generated pages and
        ' the statistics file.
        If Me.OutputBucket IsNot Nothing Then
            Call (New UploadDirectoryToS3Action With {.Directory = Me.OutputDirectory, .Bucket = Me.OutputBucket}).Execute(engine)
        End If
    End Sub

    ''' <summary>
    ''' The same user is attached to every ServerRequest built in CreateDocument.
    ''' </summary>
    Friend User As New AuthenticatedUser

    ' Queue lo utilizamos para saber cuando se ha terminado
    ' Para calcular lo tasa de generación se utiliza el Count de ConversionDictionary
    Friend AllItems As New List(Of QueueItem)
    ''' <summary>
    ''' Any exception from one page stops the whole run and is rethrown with that page's URI.
    ''' Statistics are refreshed every 10 pages and once more at the end, so with 25 pages they are
    ''' written after pages 10 and 20 and after the loop.
    ''' </summary>
    Public Sub CreateStaticDocuments(engine As EngineContext, logger As Logger)
        For Each url In Me.RouteServer.ParameterlessRoutes
            EnqueueUrl(url.ToString, Nothing)
        Next

        Dim counter = 0
        While Me.Queue.Count <> 0
            Dim item = Me.Queue.Dequeue
            Try
                Me.CreateDocument(item, engine, logger)
            Catch ex As Exception
                Throw New SydadexException(String.Format(Language.Literals.UnexpectedProblemGeneratingThePageParameter, item.Uri.ToString), ex, False)
            End Try
            counter += 1
            If counter Mod 10 = 0 Then
                Me.ActualizarInfo()
            End If
        End While
        Me.ActualizarInfo()
    End Sub

    Private Sub CreateDocument(item As QueueItem, engine As EngineContext, logger As Logger)
        Dim uri = item.Uri
        ' The entry always exists, because EnqueueUrl adds the URL to ConversionDictionary before
        ' queuing it.
        Dim output = Me.ConversionDictionary(uri.ToString)
        Dim outputFile = Me.OutputDirectory.Combine(output)
        outputFile.Directory.CreateIfNotExists()

        logger.WriteLine(String.Format(Language.Literals.GeneratingParameterBetweenQuotes, uri))

        Dim request = New ServerRequest(uri, Me.User)
        ' A response that does not parse as XML leaves x as Nothing and ends in the exception
        ' below.
        Dim x = Me.RouteServer.GetResponse(request, True).StringContent.TryToXml

        If x IsNot Nothing Then

            ' Añadir información del querystring en las páginas html 
            ' funciona igual que añadiendo el atributo data-query al elemento html, pero así no nos saldrá al get el elemento
            If x.IsHtml Then x.Root.AddAttribute("data-query", uri.ToString)

            ' Absolute URIs are only recorded, URIs in form elements are left untouched, and every
            ' other one is resolved against the current page and enqueued.
            For Each originalUrl In x.UriAttributes
                Dim att = originalUrl.Value
                Dim url = att.ToUri

                If url.IsAbsoluteUri Then
                    ' Dejamos las direcciones absolutas tal cual
                    Me.ExternalLinks.Add(url)
                ElseIf originalUrl.Parent.IsForm Then
                    ' Formularios los dejamos tal cual
                Else
                    Dim attNormalized As String = Me.GetNormalizedUrl(uri, att)
                    Dim enqueued = Me.EnqueueUrl(attNormalized, item)
                    If enqueued IsNot Nothing Then
                        ' The link becomes the PathTo result from this page's path to what
                        ' EnqueueUrl returned: the output file name for pages, or the URL itself
                        ' for resources and broken links.
                        originalUrl.Value = uri.AbsolutePathString.PathTo(enqueued)
                    End If
                End If
            Next
            outputFile.WriteText(x.ToString)
        Else
            Throw New SydadexException(String.Format(Language.Literals.NotValidXMLFileParameterBetweenParenthesesColonParameter, uri, outputFile.FullName))
        End If

    End Sub


    ''' <summary>
    ''' Output directory/GenerationInfo.html
    ''' </summary>
    <NoSerialize>
    Public ReadOnly Property GenerationInfoFile As FileInfo
        Get
            Return Me.OutputDirectory.Combine("GenerationInfo.html")
        End Get
    End Property
    ''' <summary>
    ''' A self reference keeps the current page's path and takes only the target's query and anchor;
    ''' any other target is combined with the current page's directory, so a link img/a.png on a
    ''' page under /blog/ resolves inside that directory.
    ''' </summary>
    Private Function GetNormalizedUrl(url As Uri, targetUrl As String) As String
        Dim result As String
        Dim absolutePath As String = url.GetAbsolutePath
        If targetUrl.ToUri.IsSelfUri Then
            result = absolutePath & targetUrl.ToUri.GetQueryAndAnchor
        Else
            result = url.GetDirectory.ToUri.CombineUrl(targetUrl).ToString
        End If
        Return result
    End Function
    Private RouteServer As SiteRouter
    ''' <summary>
    ''' Returns the string that should replace a link. Broken and resource URLs are returned
    ''' unchanged and never stored, so each later occurrence of a broken link is added to
    ''' BrokenLinks again.
    ''' </summary>
    Private Function EnqueueUrl(url As String, parent As QueueItem) As String
        If Not Me.ConversionDictionary.ContainsKey(url) And Not Me.ConversionDictionary.Count = Me.MaxPages Then
            Dim uri = url.ToUri

            Dim pathString = uri.AbsolutePathString

            Dim route = Me.RouteServer.GetRoute(pathString)
            ' AndAlso binds tighter than OrElse, so a link is broken when there is no route at
            ' all, or when its route is a resources directory that lacks the file.
            If route Is Nothing OrElse route.IsResourcesDirectory AndAlso Not Me.RouteServer.Exists(pathString) Then
                ' No existe. 
                Me.BrokenLinks.Add(url)
                Return url
            ElseIf route.IsResourcesDirectory Then
                ' Existing resources need no generation, since Invoke already copied the resource
                ' directories.
                Return url
            End If

            Dim outputFullFile = uri.AttachQueryToFileName.ToString
            Me.ConversionDictionary.Add(url, outputFullFile)
            ' An anchored URL gets its own dictionary entry but no queue item; the recursive call
            ' queues the anchorless URL unless it is already known, so a page is generated once
            ' whatever anchors point at it.
            If uri.HasAnchor Then
                'Mandamos a la cola la dirección sin almohadilla para que la procese
                EnqueueUrl(uri.RemoveAnchor.ToString, parent)
            Else
                Dim c = New QueueItem(uri, parent)
                Me.AllItems.Add(c)
                Me.Queue.Enqueue(c)
            End If
        End If
        ' For URLs skipped because MaxPages was reached, this lookup decides the return value, and
        ' a Nothing result leaves the link unrewritten in CreateDocument.
        Return Me.ConversionDictionary.ItemOrNothing(url)
    End Function

    ''' <summary>
    ''' Fullmode shows every external link
    ''' </summary>
    ''' <param name="fullMode"></param>
    Public Sub ActualizarInfo(Optional fullMode As Boolean = False)
        Dim builder As New Text.StringBuilder()
        If Me.AllItems.Count = 0 Then Exit Sub
        Dim STartTime As Date = Me.AllItems.First.CreatedTime
        builder.AppendLine($"# Generation statistics")
        builder.AppendLine()
        builder.AppendLine($"- **Start time:** {STartTime.ToIsoFormatWithTime}")
        builder.AppendLine($"- **Pages detected:** {Me.AllItems.Count.ToString("N0")}")
        builder.AppendLine($"- **Generated pages:** {(Me.AllItems.Count - Me.Queue.Count).ToString("N0")}")
        builder.AppendLine($"- **Duration:** {STartTime.MinutesElapsed.ToString("N2")} minutes.")
        builder.AppendLine($"- **Pending pages:** {Me.Queue.Count.ToString("N0")}")
        builder.AppendLine($"- **External links:** {Me.ExternalLinks.Count.ToString("N0")}")
        Dim speed As Double
        ' With 50 pages generated after 20 seconds, speed is 50 / 20 = 2.5 pages per second.
        speed = ((Me.AllItems.Count - Me.Queue.Count) / STartTime.SegundosTranscurridos).Round(1)
        builder.AppendLine($"- **Speed:** {speed.ToString("N1")} pages per second.")

        If Me.Queue.IsEmpty = False Then
            builder.AppendLine("# Pending pages")
            For Each item In Me.Queue
                builder.AppendLine($"- {item.Uri.ToString}")
            Next
        End If

        If Me.BrokenLinks.IsNotEmpty Then
            builder.AppendLine($"# Broken internal links")
            builder.AppendLine()
            For Each kvp In Me.BrokenLinks.Distinct
                Dim wrongText = kvp
                Dim count = Me.BrokenLinks.Where(Function(u) u = wrongText).Count
                builder.AppendLine($"- {wrongText} ({count})")
            Next
        End If

        If fullMode Then

            ' Holds every distinct external image URI sorted by text; only those for which
            ' Accesible is false are listed under the broken heading.
            Dim brokenExternalLinks As List(Of Uri) = (From u In Me.ExternalLinks.DistinctUris
                                                       Where u.IsImage
                                                       Order By u.ToString).ToList
            builder.AppendLine($"# Broken external links (images)")
            builder.AppendLine()

            Dim accesibles = (From i In brokenExternalLinks
                              Where Not i.Accesible).ToList
            If accesibles.IsNotEmpty Then
                For Each broken In accesibles
                    Dim count = Me.ExternalLinks.Where(Function(u) u.ToString = broken.ToString).Count
                    builder.AppendLine($"- {broken.ToString} ({count})")
                Next
            Else
                builder.AppendLine(Language.Literals.AllImagesAreAccesibleCheck)
            End If

            ' This query is deferred, so it is evaluated again on each IsNotEmpty, Distinct and
            ' Count call below.
            Dim noImages = (From u In Me.ExternalLinks
                            Where Not u.IsImage)
            If noImages.IsNotEmpty Then
                builder.AppendLine($"# External links (no images)")
                builder.AppendLine()
                For Each kvp In noImages.Distinct.OrderBy(Function(u) u.ToString)
                    Dim wrongText As String, state As String
                    wrongText = kvp.ToString
                    Dim count = noImages.Count(Function(u) u.ToString = wrongText)
                    state = ""
                    builder.AppendLine($"- {state} {kvp.ToString} ({count})")
                Next
            End If

            If brokenExternalLinks.IsNotEmpty Then
                builder.AppendLine($"# External links (images)")
                builder.AppendLine()
                For Each kvp In brokenExternalLinks.Distinct.OrderBy(Function(u) u.ToString)
                    Dim count = brokenExternalLinks.Where(Function(u) u.ToString = kvp.ToString).Count
                    builder.AppendLine($"- {kvp.ToString} ({count})")
                Next
            End If


        End If

        Dim x = builder.ToString.MarkDownTransform
        Me.GenerationInfoFile.WriteText(x.ToString)
    End Sub


    ''' <summary>
    ''' Level is 0 for root pages and one more than the parent's level for linked pages; CreatedTime
    ''' is set at construction and gives the report's start time.
    ''' </summary>
    Public Class QueueItem
        Public Property Level As Integer
        Public Property Uri As Uri

        Public Sub New(uri As Uri, parent As QueueItem)
            Me.Uri = uri
            If parent IsNot Nothing Then Me.Level = parent.Level + 1
        End Sub
        Public Property CreatedTime As Date = Date.Now
    End Class
End Class
