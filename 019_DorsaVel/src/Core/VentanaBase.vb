' Builds a window around a panel at run time: a ribbon made from the panel's pages and groups, the
' panel itself, and accept and cancel buttons, with size and resizing taken from the panel's
' settings. Create only builds the window. MostrarVentana shows it modally under the active window
' and reports acceptance, while MostrarVentanaNoModal shows it and returns it. Acceptance is the
' Aceptado flag, set by Aceptar or by a successful save on closing; OnClosing reads it to decide
' whether to ask about unsaved changes, and calls the panel's OnClose when the close goes ahead.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports DevExpress.Xpf.Ribbon

Namespace Paneles

    ''' <summary>
    ''' The window that shows a <see cref="PanelBase"/>: its ribbon pages on top, the panel, and the
    ''' accept and cancel buttons at the bottom.
    ''' </summary>
    Public Class VentanaBase
        Inherits Window

        ''' <summary>
        ''' Stays False until Aceptar succeeds or a save on closing succeeds; MostrarVentana returns
        ''' it once ShowDialog ends.
        ''' </summary>
        Private Aceptado As Boolean

        Public ReadOnly Property Panel As PanelBase

        Private Sub New(panel As PanelBase)
            Me.Panel = panel
            Title = panel.Titulo
            Dim root As New DockPanel
            ' Ribbon pages are added as they are; loose groups are gathered in one extra page
            ' captioned with the panel's title, added after them.
            If panel.RibbonPages.Any OrElse panel.RibbonPageGroups.Any Then
                Dim ribbon As New RibbonControl
                For Each p In panel.RibbonPages
                    ribbon.Items.Add(p)
                Next
                If panel.RibbonPageGroups.Any Then
                    Dim page As New RibbonPage With {.Caption = panel.Titulo}
                    For Each g In panel.RibbonPageGroups
                        page.Groups.Add(g)
                    Next
                    ribbon.Items.Add(page)
                End If
                DockPanel.SetDock(ribbon, Dock.Top)
                root.Children.Add(ribbon)
            End If
            Dim botones As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(6)}
            Dim aceptar As New Button With {.Content = Literals.Accept, .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(3),
                .Visibility = If(panel.MostrarBtnAceptar, Visibility.Visible, Visibility.Collapsed)}
            ' IsDefault makes Enter run Aceptar. The cancel button's IsCancel closes the window on
            ' Escape or click without setting Aceptado, so OnClosing may still ask to save.
            AddHandler aceptar.Click, Sub() Me.Aceptar()
            Dim cancelar As New Button With {.Content = Literals.Cancel, .IsCancel = True, .MinWidth = 80, .Margin = New Thickness(3),
                .Visibility = If(panel.MostrarBtnCancelar, Visibility.Visible, Visibility.Collapsed)}
            botones.Children.Add(aceptar)
            botones.Children.Add(cancelar)
            DockPanel.SetDock(botones, Dock.Bottom)
            root.Children.Add(botones)
            ' Added after the docked bars, so as the DockPanel's last child the panel fills the
            ' space left between them.
            root.Children.Add(panel)
            Content = root
            WindowStartupLocation = WindowStartupLocation.CenterOwner
            ' An empty StartSize sizes the window to its content; otherwise the start size is set,
            ' and the panel's own SizeToContent replaces it unless that is Manual.
            If panel.StartSize.IsEmpty Then
                SizeToContent = SizeToContent.WidthAndHeight
            Else
                Width = panel.StartSize.Width
                Height = panel.StartSize.Height
                If panel.SizeToContent <> SizeToContent.Manual Then SizeToContent = panel.SizeToContent
            End If
            ' Fixing both sides disables resizing; fixing one pins it with equal min and max, e.g.
            ' a fixed height of 400 gives MinHeight = MaxHeight = 400 while the width stays free.
            If Not panel.IsHeightSizable AndAlso Not panel.IsWidthSizable Then
                ResizeMode = ResizeMode.NoResize
            ElseIf Not panel.IsHeightSizable Then
                MinHeight = Height : MaxHeight = Height
            ElseIf Not panel.IsWidthSizable Then
                MinWidth = Width : MaxWidth = Width
            End If
        End Sub

        ''' <summary>
        ''' A window with the panel, not yet shown (a main window).
        ''' </summary>
        Public Shared Function Create(panel As PanelBase) As VentanaBase
            Return New VentanaBase(panel)
        End Function

        ''' <summary>
        ''' Shows the panel in a modal window; True when it was accepted.
        ''' </summary>
        Public Shared Function MostrarVentana(panel As PanelBase) As Boolean
            Dim v = Create(panel)
            ' The active window becomes the owner so that CenterOwner centers the dialog over it;
            ' with no active window the dialog has no owner.
            Dim owner = Application.Current?.Windows.OfType(Of Window).FirstOrDefault(Function(w) w.IsActive)
            If owner IsNot Nothing AndAlso owner IsNot v Then v.Owner = owner
            v.ShowDialog()
            Return v.Aceptado
        End Function

        ''' <summary>
        ''' Shows the panel in a window that doesn't block the others.
        ''' </summary>
        Public Shared Function MostrarVentanaNoModal(panel As PanelBase) As VentanaBase
            Dim v = Create(panel)
            v.Show()
            Return v
        End Function

        ''' <summary>
        ''' Saves the panel's changes (unless it only closes) and closes the window as accepted.
        ''' </summary>
        Public Sub Aceptar()
            ' A failed save keeps the window open and leaves Aceptado False.
            If Not Panel.BtnAceptarSoloCierra AndAlso Not Panel.GuardarCambios() Then Return
            Aceptado = True
            Close()
        End Sub

        Protected Overrides Sub OnClosing(e As CancelEventArgs)
            ' Asks only on an unaccepted close of a modified panel that isn't set to close without
            ' asking. Yes saves, and cancels the close if saving fails; Cancel keeps the window
            ' open; No closes and drops the changes.
            If Not Aceptado AndAlso Not Panel.CerrarSinPreguntar AndAlso Panel.Modificado Then
                Select Case UserInteraction.PreguntaCancelable(Literals.AskSaveChanges)
                    Case QuestionResult.Yes
                        If Panel.GuardarCambios() Then Aceptado = True Else e.Cancel = True
                    Case QuestionResult.Cancel
                        e.Cancel = True
                End Select
            End If
            ' The panel's OnClose runs only when nothing here cancelled the close.
            If Not e.Cancel Then Panel.OnClose()
            MyBase.OnClosing(e)
        End Sub

    End Class

End Namespace
