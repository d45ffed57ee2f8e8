Imports System.Windows.Controls
Imports System.Windows.Media
Imports Microsoft.Win32

''' <summary>
''' A value with the text a list shows for it (for enum values: their Description).
''' </summary>
Public Class EnumItem(Of T)

    Public Sub New(value As T)
        Me.New(value, If(TypeOf value Is [Enum], DirectCast(CObj(value), [Enum]).DescriptionAttribute(), value?.ToString))
    End Sub

    Public Sub New(value As T, text As String)
        Me.Value = value
        Me.Text = text
    End Sub

    Public ReadOnly Property Value As T
    Public ReadOnly Property Text As String

    ''' <summary>
    ''' One item for each value of the enum T.
    ''' </summary>
    Public Shared Function GetValues() As IEnumerable(Of EnumItem(Of T))
        Return [Enum].GetValues(GetType(T)).Cast(Of T).Select(Function(v) New EnumItem(Of T)(v)).ToList
    End Function

    Public Overrides Function ToString() As String
        Return Text
    End Function

End Class

''' <summary>
''' The clipboard of the system.
''' </summary>
Public Module SystemClipboard

    ''' <summary>
    ''' Copies the text and tells the user with the message (when there is one).
    ''' </summary>
    Public Sub Copy(text As String, Optional message As String = Nothing)
        Clipboard.SetText(If(text, String.Empty))
        If Not String.IsNullOrEmpty(message) Then UserInteraction.Box(message)
    End Sub

End Module

''' <summary>
''' The images that show a task under way.
''' </summary>
Public Module ImagenesAnimadas

    Public ReadOnly Property LoadingAnimado As ImageSource
        Get
            Return Recursos.BitmapImage("/Resources/img/loading.gif")
        End Get
    End Property

End Module

''' <summary>
''' The message boxes of the desktop programs.
''' </summary>
Public Class DorsaVelMessajeBox

    Private Shared Function Icono(t As MessageType) As MessageBoxImage
        Select Case t
            Case MessageType.Error : Return MessageBoxImage.Error
            Case MessageType.Warning, MessageType.WarningQuestion : Return MessageBoxImage.Warning
            Case MessageType.Question : Return MessageBoxImage.Question
            Case Else : Return MessageBoxImage.Information
        End Select
    End Function

    Private Shared Function Texto(msg As Message) As String
        Dim t = msg.glm
        If msg.Excepcion IsNot Nothing AndAlso String.IsNullOrEmpty(t) Then t = msg.Excepcion.Message
        If Not String.IsNullOrEmpty(msg.AdditionalInformation) Then t &= Environment.NewLine & msg.AdditionalInformation
        Return t
    End Function

    Private Shared ReadOnly Property Titulo As String
        Get
            Return Application.Current?.MainWindow?.Title
        End Get
    End Property

    Public Shared Function Show(msg As Message) As MessageBoxResult
        Return MessageBox.Show(Texto(msg), Titulo, MessageBoxButton.OK, Icono(msg.MessageType))
    End Function

    ''' <summary>
    ''' Asks the question of the message: Yes/No (and Cancel when it is cancelable).
    ''' </summary>
    Public Shared Function AskQuestion(msg As Message) As MessageBoxResult
        Return MessageBox.Show(Texto(msg), Titulo, If(msg.EsCancelable, MessageBoxButton.YesNoCancel, MessageBoxButton.YesNo), Icono(msg.MessageType))
    End Function

    ''' <summary>
    ''' Shows the message with a button for each command (and Cancel when it is cancelable). A
    ''' command that closes the message gives OK; Cancel or closing the box give Cancel.
    ''' </summary>
    Public Shared Function Show(msg As Message, commands As IEnumerable(Of CommandInfo)) As MessageBoxResult
        Dim result = MessageBoxResult.Cancel
        Dim w As New Window With {.Title = Titulo, .SizeToContent = SizeToContent.WidthAndHeight, .WindowStartupLocation = WindowStartupLocation.CenterOwner, .ResizeMode = ResizeMode.NoResize}
        Dim panel As New StackPanel With {.Margin = New Thickness(12)}
        panel.Children.Add(New TextBlock With {.Text = Texto(msg), .TextWrapping = TextWrapping.Wrap, .MaxWidth = 500, .Margin = New Thickness(0, 0, 0, 12)})
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        For Each ci In commands.EmptyIfNull
            Dim info = ci
            Dim b As New Button With {.Content = info.Comando.Name, .Margin = New Thickness(3), .MinWidth = 80, .Command = info.Comando}
            If info.CierraMensaje Then AddHandler b.Click, Sub()
                                                                result = MessageBoxResult.OK
                                                                w.Close()
                                                            End Sub
            buttons.Children.Add(b)
        Next
        If msg.EsCancelable Then buttons.Children.Add(New Button With {.Content = Literals.Cancel, .IsCancel = True, .Margin = New Thickness(3), .MinWidth = 80})
        panel.Children.Add(buttons)
        w.Content = panel
        w.ShowDialog()
        Return result
    End Function

End Class

''' <summary>
''' A key of the registry of the current user, described by a class T (its path).
''' </summary>
Public MustInherit Class RegisterKey(Of T As {RegisterKey(Of T), New})

    ''' <summary>
    ''' The path of the key under HKEY_CURRENT_USER.
    ''' </summary>
    Protected MustOverride ReadOnly Property KeyPath As String

    Protected Shared ReadOnly Property Path As String
        Get
            Return New T().KeyPath
        End Get
    End Property

    Public Shared ReadOnly Property Exists As Boolean
        Get
            Using k = Registry.CurrentUser.OpenSubKey(Path)
                Return k IsNot Nothing
            End Using
        End Get
    End Property

    Protected Shared Function GetValue(name As String) As Object
        Using k = Registry.CurrentUser.OpenSubKey(Path)
            Return k?.GetValue(name)
        End Using
    End Function

    Protected Shared Sub SetValue(name As String, value As Object)
        Using k = Registry.CurrentUser.CreateSubKey(Path)
            k.SetValue(name, value)
        End Using
    End Sub

End Class

''' <summary>
''' The registry key of the Excel add-in (QuanoRex). LoadBehavior 3 loads it when Excel starts.
''' </summary>
Public Class ExcelAddInRegistryKey
    Inherits RegisterKey(Of ExcelAddInRegistryKey)

    Protected Overrides ReadOnly Property KeyPath As String
        Get
            Return "Software\Microsoft\Office\Excel\Addins\QuanoRex"
        End Get
    End Property

    Public Shared Property LoadBehavior As Integer
        Get
            Return CInt(If(GetValue(NameOf(LoadBehavior)), 0))
        End Get
        Set(value As Integer)
            SetValue(NameOf(LoadBehavior), value)
        End Set
    End Property

End Class

''' <summary>
''' A control with two lists of items: the items offered (DataSource) and the items taken (DataTarget).
''' </summary>
Public Interface IExchangeListsControl(Of T)
    Property DataSource As ObjectModel.ObservableCollection(Of T)
    Property DataTarget As ObjectModel.ObservableCollection(Of T)
End Interface

''' <summary>
''' Moves the items selected in the list of one side of an <see cref="IExchangeListsControl(Of T)"/>
''' to the other side.
''' </summary>
Public Class ExchangeListsHelper(Of T)

    Private ReadOnly Control As IExchangeListsControl(Of T)
    Private ReadOnly SourceList As ListBox
    Private ReadOnly TargetList As ListBox

    Public Sub New(control As IExchangeListsControl(Of T), sourceList As ListBox, targetList As ListBox)
        Me.Control = control
        Me.SourceList = sourceList
        Me.TargetList = targetList
    End Sub

    Private Shared Sub Move(items As IEnumerable(Of T), origen As ObjectModel.ObservableCollection(Of T), destino As ObjectModel.ObservableCollection(Of T))
        For Each i In items.ToList
            origen?.Remove(i)
            destino?.Add(i)
        Next
    End Sub

    Public Sub AddSelectedItemsToTarget()
        Move(SourceList.SelectedItems.Cast(Of T), Control.DataSource, Control.DataTarget)
    End Sub

    Public Sub RemoveSelectedItemsFromTarget()
        Move(TargetList.SelectedItems.Cast(Of T), Control.DataTarget, Control.DataSource)
    End Sub

End Class
