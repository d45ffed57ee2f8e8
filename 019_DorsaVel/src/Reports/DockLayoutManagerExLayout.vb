Imports ValmeZo
Imports ValmeZo.Language
Imports DevExpress.Xpf.Docking

Namespace Controls

    ''' <summary>
    ''' The sheet layout of a dashboard in the docking manager (the reverse of BellaLin's
    ''' ExtensionesDeLayout.Load): groups by orientation, a document group whose pages are document
    ''' panels each hosting a manager of its own, and a panel view for each terminal.
    ''' </summary>
    Partial Public Class DockLayoutManagerEx

        Private ReadOnly PageManagers As New List(Of DockLayoutManagerEx)

        Public Sub LoadLayout(layout As ILayout, createPanel As Func(Of IPanel, LayoutPanel))
            UnlinkAllLinkedManagersEachOther()
            Dim root = If(layout Is Nothing, Nothing, CreateItem(layout, createPanel))
            If TypeOf root Is LayoutGroup Then
                LayoutRoot = CType(root, LayoutGroup)
            Else
                LayoutRoot = New LayoutGroup()
                If root IsNot Nothing Then LayoutRoot.Items.Add(root)
            End If
        End Sub

        Private Function CreateItem(l As ILayout, createPanel As Func(Of IPanel, LayoutPanel)) As BaseLayoutItem
            Dim item As BaseLayoutItem
            If l.Orientation = LayoutOrientation.Terminal Then
                item = createPanel(l.DataPanel)
            Else
                Dim g As LayoutGroup
                Select Case l.Orientation
                    Case LayoutOrientation.Sheet : g = New DocumentGroup()
                    Case LayoutOrientation.Tabbed : g = New TabbedGroup()
                    Case LayoutOrientation.Horitzontal : g = New LayoutGroup With {.Orientation = Orientation.Horizontal}
                    Case Else : g = New LayoutGroup With {.Orientation = Orientation.Vertical}
                End Select
                For Each child In l.Items.EmptyIfNull()
                    If l.Orientation = LayoutOrientation.Sheet Then
                        Dim page As New DockLayoutManagerEx
                        page.LoadLayout(child, createPanel)
                        PageManagers.Add(page)
                        g.Items.Add(New DocumentPanel With {.Caption = child.Name, .Content = page, .IsSelectedItem = child.IsVisible})
                    Else
                        g.Items.Add(CreateItem(child, createPanel))
                    End If
                Next
                item = g
            End If
            If item IsNot Nothing Then
                If Not String.IsNullOrEmpty(l.ItemWidth) Then item.ItemWidth = ToGridLength(l.ItemWidth)
                If Not String.IsNullOrEmpty(l.ItemHeight) Then item.ItemHeight = ToGridLength(l.ItemHeight)
            End If
            Return item
        End Function

        Private Shared Function ToGridLength(text As String) As GridLength
            Return CType(New GridLengthConverter().ConvertFromInvariantString(text), GridLength)
        End Function

        ''' <summary>Releases the managers of the pages (and theirs) built by the last LoadLayout.</summary>
        Public Sub UnlinkAllLinkedManagersEachOther()
            For Each m In PageManagers
                m.UnlinkAllLinkedManagersEachOther()
            Next
            PageManagers.Clear()
        End Sub

        ''' <summary>
        ''' Asks the new name of a panel or page: a data panel takes it as its name (its view model
        ''' tells the caption), another item as its caption.
        ''' </summary>
        Public Sub Rename(item As BaseLayoutItem)
            If item Is Nothing Then Return
            Dim vm = TryCast(item.DataContext, Reports.PanelViewModel)
            Dim current = If(vm IsNot Nothing, vm.Panel.Name, Convert.ToString(item.Caption))
            Dim answer = Paneles.PanelCampoTexto.AskText(New Paneles.PanelTextFieldOptions With {.Title = Literals.Rename, .Description = Literals.Name, .DefaultValue = current})
            If Not answer.IsAccepted Then Return
            If vm IsNot Nothing Then
                vm.Panel.Name = answer.Value
                vm.RaisePropertyChanged(NameOf(Reports.PanelViewModel.Panel))
            Else
                item.Caption = answer.Value
            End If
            OnDockOperationFinished()
        End Sub

    End Class

End Namespace
