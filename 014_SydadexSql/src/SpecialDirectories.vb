' Folder kinds, each Description a short lowercase key such as temp or appdata.
Imports System.ComponentModel

Public Enum SpecialDirectories
<Description("documents")>
MyDocuments
<Description("temp")>
Temp
<Description("desktop")>
Desktop
<Description("appdata")>
AppData
<Description("local")>
LocalData
<Description("dropbox")>
Dropbox
End Enum
