''' <summary>
''' Shared markup names and a builder for the HTML head element of generated pages. HtmlHead always
''' emits a UTF-8 content-type meta tag. When useBootstrap is set, it also appends compatibility and
''' viewport meta tags and stylesheets for Bootstrap, its theme, a further theme, the dropdown
''' enhancement and DataTables. It then adds scripts for jQuery, Bootstrap, the dropdown
''' enhancement, d3, uvCharts and DataTables, all loaded from CDNs.
''' </summary>
Public Module Constants
    ''' <summary>
    ''' Public constants are compiled into the code that references them, so a changed value takes
    ''' effect there only after that code is rebuilt.
    ''' </summary>
    Public Const SkipDivClass As String = "skipDiv"
    Public Const ButtonActionAtt As String = "buttonAction"
    Public Const DataAtt As String = "data"
    Public Const ParamListAtt As String = "paramlist"

    Public Function HtmlHead(Optional useBootstrap As Boolean = True) As XElement
        Dim xmetat As New XElement("meta",
                                   New XAttribute("http-equiv", "Content-Type"),
                                   New XAttribute("content", "text/html; charset=UTF-8"))


        Dim xMeta10 As New XElement("meta",
                                  New XAttribute("http-equiv", "X-UA-Compatible"),
                                  New XAttribute("content", "IE=edge"))

        Dim xMeta20 As New XElement("meta",
                                  New XAttribute("name", "viewport"),
                                  New XAttribute("content", "width=device-width, initial-scale=1"))

        'Css de bootstrap y theme 
        Dim xLink As New XElement("link",
                                     New XAttribute("rel", "stylesheet"),
                                     New XAttribute("href", "https://maxcdn.bootstrapcdn.com/bootstrap/3.3.5/css/bootstrap.min.css"),
                                     New XAttribute("integrity", "sha512-dTfge/zgoMYpP7QbHy4gWMEGsbsdZeCXz7irItjcC3sPUFtf0kuFbDz/ixG7ArTxmDjLXDmezHubeNikyKGVyQ=="),
                                     New XAttribute("crossorigin", "anonymous")
                                     )
        'Css de bootstrap y theme 
        Dim xLink2 As New XElement("link",
                                     New XAttribute("rel", "stylesheet"),
                                     New XAttribute("href", "https://maxcdn.bootstrapcdn.com/bootstrap/3.3.5/css/bootstrap-theme.min.css"),
                                     New XAttribute("integrity", "sha384-aUGj/X2zp5rLCbBxumKTCw2Z50WgIr1vs/PFN4praOTvYXWlVyh2UtNUU0KAUhAX"),
                                     New XAttribute("crossorigin", "anonymous")
                                     )
        ' Unlike the two Bootstrap stylesheets, this link carries no integrity hash, so the
        ' browser loads it without checking its content. For those two, changing the href without
        ' updating the integrity value makes the browser reject the file.
        Dim xLinkcrono As New XElement("link",
                                     New XAttribute("rel", "stylesheet"),
                                     New XAttribute("href", "https://resources.example/cdn/bs-theme.css"),
                                     New XAttribute("crossorigin", "anonymous")
                                     )

        ' The empty string gives each script element content, so it serializes as an opening and
        ' closing tag pair. Browsers do not treat a self-closing script tag as closed in HTML.
        Dim xJQuery10firstversion As New XElement("script",
                                                   New XAttribute("src", "https://ajax.googleapis.com/ajax/libs/jquery/1.11.3/jquery.min.js"),
                                                   "")

        Dim xBootstrapad As New XElement("script",
                                   New XAttribute("src", "https://maxcdn.bootstrapcdn.com/bootstrap/3.3.6/js/bootstrap.min.js"),
                                   "")

        'd3js
        Dim xD3js As New XElement("script",
                                 New XAttribute("src", "http://cdnjs.cloudflare.com/ajax/libs/d3/3.2.2/d3.v3.min.js"),
                                 "")

        'uvCharts
        Dim xUvCharts As New XElement("script",
                               New XAttribute("src", "https://resources.example/cdn/uvcharts.min.js"),
                               "")

        'Datatables
        Dim xDataTables As New XElement("script",
                                 New XAttribute("src", "http://cdn.datatables.net/1.10.10/js/jquery.dataTables.min.js"),
                                 "")
        ' Needs jQuery and the core DataTables script, which is why it comes after both in the Add
        ' call below.
        Dim xDataTablesBootstrap As New XElement("script",
                     New XAttribute("src", "https://cdn.datatables.net/1.10.10/js/dataTables.bootstrap.min.js"),
                     "")

        Dim xDataTablesCSS As New XElement("link",
                                                   New XAttribute("rel", "stylesheet"),
                                                   New XAttribute("href", "https://cdn.datatables.net/1.10.10/css/dataTables.bootstrap.min.css"))

        'ddEnhance
        Dim xddEnhance As New XElement("script",
                                 New XAttribute("src", "https://cdn.rawgit.com/behigh/bootstrap_dropdowns_enhancement/master/dist/js/dropdowns-enhancement.js"),
                                 "")
        Dim xddEnhanceCss As New XElement("link",
                                     New XAttribute("rel", "stylesheet"),
                                     New XAttribute("href", "https://cdn.rawgit.com/behigh/bootstrap_dropdowns_enhancement/master/dist/css/dropdowns-enhancement.css"))

        ' Created with the charset meta as its only child, so the charset declaration precedes
        ' every other child, including when useBootstrap is False.
        Dim xHead As New XElement("head",
                                  xmetat
                                   )

        If useBootstrap Then
            ' XElement.Add appends in argument order, so stylesheets come before scripts and
            ' jQuery loads before Bootstrap and the plugins that need it. When useBootstrap is
            ' False, everything built above except the charset tag is discarded.
            xHead.Add(
                xMeta10, xMeta20, xLink, xLink2, xLinkcrono,
                xddEnhanceCss, xDataTablesCSS,
                xJQuery10firstversion, xBootstrapad, xddEnhance,
                xD3js, xUvCharts, xDataTables, xDataTablesBootstrap
            )
        End If
        Return xHead
    End Function

End Module
