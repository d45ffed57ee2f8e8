Imports DevExpress.Xpf.Ribbon

Namespace Controls

    ''' <summary>
    ''' The backstage tab that saves the window's document where it is, or in a file the user
    ''' chooses. BeforeSave runs first, so the window can put its current state into the document.
    ''' </summary>
    Public Class RibbonBackstageSaveAsTab
        Inherits BackstageTabItem

        Public Shared ReadOnly DocumentProperty As DependencyProperty = DependencyProperty.Register(NameOf(Document), GetType(ISaveableAs), GetType(RibbonBackstageSaveAsTab),
                                                                                                   New FrameworkPropertyMetadata(Sub(d, e) DirectCast(d, RibbonBackstageSaveAsTab).RaiseCommands()))

        Public Event BeforeSave As EventHandler

        Public Sub New()
            SaveCommand = New Comando(Literals.Save, Sub() Save(), Function() Document IsNot Nothing)
            SaveAsCommand = New Comando(Literals.SaveAs, Sub() SaveAs(), Function() Document IsNot Nothing)
            SaveToServerCommand = New Comando(Literals.SaveToServer, Sub() SaveToServer(), Function() Document IsNot Nothing AndAlso Document.CanSaveAsInDocumentServer)
            Dim panel As New StackPanel With {.Margin = New Thickness(8)}
            For Each c In {SaveCommand, SaveAsCommand, SaveToServerCommand}
                panel.Children.Add(New Button With {.Content = c.Name, .Command = c, .Margin = New Thickness(2), .HorizontalAlignment = HorizontalAlignment.Left, .MinWidth = 120})
            Next
            Content = panel
        End Sub

        ''' <summary>
        ''' The document the window shows; Nothing disables the commands.
        ''' </summary>
        Public Property Document As ISaveableAs
            Get
                Return GetValue(DocumentProperty)
            End Get
            Set(value As ISaveableAs)
                SetValue(DocumentProperty, value)
            End Set
        End Property

        Public ReadOnly Property SaveCommand As Comando
        Public ReadOnly Property SaveAsCommand As Comando
        Public ReadOnly Property SaveToServerCommand As Comando

        Private Sub RaiseCommands()
            SaveCommand.RaiseCanExecuteChanged()
            SaveAsCommand.RaiseCanExecuteChanged()
            SaveToServerCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Saves where the document was read from; a document never saved asks for a file.
        ''' </summary>
        Public Sub Save()
            If Document.ActualLocation Is Nothing Then
                SaveAs()
            Else
                RaiseEvent BeforeSave(Me, EventArgs.Empty)
                Document.Save()
            End If
        End Sub

        Public Sub SaveAs()
            Dim file = SaveFileDialog.SelectFile(New SaveFileDialogOptions With {.Title = Literals.SaveAs, .DefaultFileName = Document.DefaultFileName})
            If file Is Nothing Then Return
            RaiseEvent BeforeSave(Me, EventArgs.Empty)
            Document.SaveAs(file.ToFileLocation)
        End Sub

        ''' <summary>
        ''' Saves into a document server through the save-as registered for the document's type
        ''' (RegisterCustomSaveAsInDocumentServer); the command is off when none is.
        ''' </summary>
        Public Sub SaveToServer()
            RaiseEvent BeforeSave(Me, EventArgs.Empty)
            Document.SaveAsInDocumentServer()
        End Sub

    End Class

End Namespace
