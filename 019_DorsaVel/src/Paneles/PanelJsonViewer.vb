Imports System.Text.Json
Imports System.Text.Json.Nodes

Namespace Paneles

    ''' <summary>
    ''' Shows a JSON document as a tree (objects and arrays open into their members), under the text it is read from;
    ''' an edit of the text shows the new tree, or why the text is no valid JSON. Location names where the text came
    ''' from (the title).
    ''' </summary>
    Public Class PanelJsonViewer
        Inherits PanelBase

        Private ReadOnly Texto As New TextBox With {.AcceptsReturn = True, .AcceptsTab = True, .Height = 150, .FontFamily = New Media.FontFamily("Consolas"),
                                                   .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}
        Private ReadOnly Arbol As New TreeView
        Private ReadOnly Aviso As New TextBlock With {.Foreground = Media.Brushes.Firebrick, .TextWrapping = TextWrapping.Wrap}

        Private Sub New(text As String, location As FileLocation)
            MyBase.New(If(location?.FileName, Literals.JsonViewer))
            Dim panel As New DockPanel With {.Margin = New Thickness(5)}
            DockPanel.SetDock(Texto, Dock.Top)
            DockPanel.SetDock(Aviso, Dock.Top)
            panel.Children.Add(Texto)
            panel.Children.Add(Aviso)
            panel.Children.Add(Arbol)
            Items.Add(panel)
            StartSize = New Size(700, 600)
            MostrarBtnCancelar = False
            AcceptIconVisible = False
            BtnAceptarSoloCierra = True
            AddHandler Texto.TextChanged, Sub() Mostrar()
            Texto.Text = text
        End Sub

        Private Sub Mostrar()
            Arbol.Items.Clear()
            Aviso.Text = Nothing
            If String.IsNullOrWhiteSpace(Texto.Text) Then Return
            Try
                Arbol.Items.Add(Nodo("JSON", JsonNode.Parse(Texto.Text)))
            Catch ex As JsonException
                Aviso.Text = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' The tree item of a JSON value, named by its key (or index) in its parent.
        ''' </summary>
        Private Shared Function Nodo(name As String, value As JsonNode) As TreeViewItem
            Dim item As New TreeViewItem
            Select Case True
                Case TypeOf value Is JsonObject
                    Dim o = DirectCast(value, JsonObject)
                    item.Header = $"{name} {{{o.Count}}}"
                    For Each kv In o
                        item.Items.Add(Nodo(kv.Key, kv.Value))
                    Next
                Case TypeOf value Is JsonArray
                    Dim a = DirectCast(value, JsonArray)
                    item.Header = $"{name} [{a.Count}]"
                    For i = 0 To a.Count - 1
                        item.Items.Add(Nodo(i.ToString, a(i)))
                    Next
                Case Else
                    item.Header = $"{name}: {If(value Is Nothing, "null", value.ToJsonString)}"
            End Select
            Return item
        End Function

        ''' <summary>
        ''' An empty viewer: the JSON is pasted or typed in it.
        ''' </summary>
        Public Shared Shadows Sub ShowDialog()
            ShowDialog(Nothing, Nothing)
        End Sub

        Public Shared Shadows Sub ShowDialog(text As String, location As FileLocation)
            VentanaBase.MostrarVentana(New PanelJsonViewer(text, location))
        End Sub

    End Class

End Namespace
