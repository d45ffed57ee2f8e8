' Maps file kinds to MIME strings held in each Description, with unknown at value 0 as the
' default. Some distinct members share one string, such as txt and text, jpg and jpeg, or xls and
' xlsx.
Imports System.ComponentModel

Public Enum MimeType
<Description("application/unknown")>
unknown
<Description("text/plain")>
text
<Description("text/plain")>
txt
<Description("application/msword")>
doc
<Description("text/js")>
js
<Description("text/css")>
css
<Description("text/html")>
html
<Description("image/jpeg")>
jpeg
<Description("image/jpeg")>
jpg
<Description("application/vnd.ms-xpsdocument")>
xps
<Description("application/vnd.ms-excel")>
xls
<Description("application/vnd.ms-excel")>
xlsx
<Description("application/zip")>
zip
<Description("application/zip")>
zipx
<Description("application/xml")>
xml
<Description("application/pdf")>
pdf
<Description("application/json")>
json
<Description("application/octet-stream")>
stream
<Description("image/png")>
png
<Description("image/x-icon")>
ico
	<Description("text/csv")>
	Csv
	<Description("application/yaml")>
	Yaml
	<Description("text/x-scss")>
	ApplicationXScssFragment
	' Names ValmeZo gives the types above.
	ApplicationJson = json
	PlainText = text
End Enum
