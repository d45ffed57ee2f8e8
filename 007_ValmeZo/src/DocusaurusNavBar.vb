' These classes mirror the JSON shape of a Docusaurus navbar. The lowercase property names are
' kept so that System.Text.Json writes them as the expected keys.
Imports System.Text.Json.Serialization

Public Class DocusaurusNavbar
    Public Property title As String
    ''' <summary>
    ''' Logo is left out of the JSON when it is Nothing.
    ''' </summary>
    <JsonIgnore(Condition:=JsonIgnoreCondition.WhenWritingDefault)>
    Public Property logo As DocusaurusLogo
    ''' <summary>
    ''' Items is typed Object so the serializer writes each item's runtime properties, which lets
    ''' both item kinds share one list.
    ''' </summary>
    Public Property items As New List(Of Object)
End Class
Public Class DocusaurusLogo
    Public Property alt As String
    Public Property src As String
End Class
Public Class DocusaurusNavbarItemWithoutSideBar : Inherits DocusaurusNavbarItem
    Public Property [to] As String
    Public Property position As String
    Public Property label As String
End Class
Public Class DocusaurusNavbarItemWithSideBar : Inherits DocusaurusNavbarItem
    Public Property type As String = "docSidebar"
    Public Property sidebarId As String
    Public Property position As String
    Public Property label As String
End Class
