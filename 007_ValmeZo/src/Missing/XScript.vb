''' <summary>
''' A &lt;script&gt; element whose code is written as it is (not XML-escaped), inside a CDATA-free
''' text the browser reads as JavaScript.
''' </summary>
Public Class XScript
    Inherits XElement

    Public Sub New(code As String)
        MyBase.New("script", New XRaw(code))
    End Sub

End Class

''' <summary>
''' Text written into the XML output as it is, without escaping (a script body, encoded HTML).
''' </summary>
Public Class XRaw
    Inherits XText

    Public Sub New(text As String)
        MyBase.New(text)
    End Sub

    Public Overrides Sub WriteTo(writer As Xml.XmlWriter)
        writer.WriteRaw(Value)
    End Sub

End Class
