Imports System.ComponentModel
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' What a <see cref="Comando"/> does, for the callers that give it as one object.
''' </summary>
Public Class CommandOptions
    Public Property Name As String
    Public Property Execute As Action(Of Object)
    Public Property CanExecute As Func(Of Object, Boolean)
    Public Property Icon As ImageSource
    Public Property SubCommands As IEnumerable(Of Comando)
End Class

''' <summary>
''' The command of the screens: a caption, an icon, the action and the check that enables it. A
''' command with sub-commands is a menu (its action is to open them). It is also an item that a
''' ribbon group takes as it is (IBarItem).
''' </summary>
Public Class Comando
    Implements ICommand, INotifyPropertyChanged, DevExpress.Xpf.Bars.IBarItem

    ''' <summary>
    ''' A command that never runs: the placeholder of a disabled button.
    ''' </summary>
    Public Shared ReadOnly ComandoDeshabilitado As New Comando(Sub(o) Return, Function(o) False)

    Private ReadOnly _Action As Action(Of Object)
    Private ReadOnly _CanExecute As Func(Of Object, Boolean)

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(action As Action(Of Object))
        Me.New(Nothing, action, Nothing)
    End Sub

    Public Sub New(action As Action(Of Object), canExecute As Func(Of Object, Boolean))
        Me.New(Nothing, action, canExecute)
    End Sub

    Public Sub New(nombre As String, action As Action(Of Object))
        Me.New(nombre, action, Nothing)
    End Sub

    Public Sub New(nombre As String, action As Action(Of Object), canExecute As Func(Of Object, Boolean))
        Me.Name = nombre
        _Action = action
        _CanExecute = canExecute
    End Sub

    Public Sub New(nombre As String, subComandos As IEnumerable(Of Comando))
        Me.New(nombre, Nothing, Nothing)
        Me.SubComandos = subComandos
    End Sub

    Public Sub New(options As CommandOptions)
        Me.New(options.Name, options)
    End Sub

    Public Sub New(nombre As String, options As CommandOptions)
        Me.New(nombre, options.Execute, options.CanExecute)
        Icono = options.Icon
        SubComandos = options.SubCommands
    End Sub

    Public Property Name As String
    Public Property Id As String
    Public Property SubComandos As IEnumerable(Of Comando)

    Private _Icono As ImageSource
    Public Property Icono As ImageSource
        Get
            Return _Icono
        End Get
        Set(value As ImageSource)
            _Icono = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Icono)))
        End Set
    End Property

    ''' <summary>
    ''' When set, the buttons bound to the command are hidden, not only disabled, while it can't run.
    ''' </summary>
    Public Property BindVisibility As Boolean

    Public ReadOnly Property IsVisible As Boolean
        Get
            Return Not BindVisibility OrElse CanExecute(Nothing)
        End Get
    End Property

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If _Action Is Nothing Then Return SubComandos IsNot Nothing AndAlso SubComandos.Any(Function(c) c.CanExecute(parameter))
        Return _CanExecute Is Nothing OrElse _CanExecute(parameter)
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If Not CanExecute(parameter) Then Return
        _Action?.Invoke(parameter)
    End Sub

    Public Sub Execute()
        Execute(Nothing)
    End Sub

    Public Sub RaiseCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(IsVisible)))
    End Sub

    ''' <summary>
    ''' The command as a button of <see cref="DorsaVelMessajeBox"/>; the box closes after it runs
    ''' when <paramref name="cierraMensaje"/>.
    ''' </summary>
    Public Function ToDorsaVelMessageBoxComandInfo(cierraMensaje As Boolean) As CommandInfo
        Return New CommandInfo(Me) With {.CierraMensaje = cierraMensaje}
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class

''' <summary>
''' A command with how a message box shows it.
''' </summary>
Public Class CommandInfo
    Public Sub New(comando As Comando)
        Me.Comando = comando
    End Sub
    Public ReadOnly Property Comando As Comando
    Public Property CierraMensaje As Boolean = True
    Public Property Icon32 As ImageSource
End Class

''' <summary>
''' A <see cref="CommandInfo"/> as a button of a panel: running it runs the command and then, when
''' the command closes, the panel's closing action.
''' </summary>
Public Class CommandWithCommandInfo
    Public Sub New(info As CommandInfo, onClose As Action)
        Me.Info = info
        Command = New Comando(info.Comando.Name, Sub(o)
                                                     info.Comando.Execute(o)
                                                     If info.CierraMensaje Then onClose?.Invoke()
                                                 End Sub, Function(o) info.Comando.CanExecute(o)) With {.Icono = info.Comando.Icono}
    End Sub
    Public ReadOnly Property Info As CommandInfo
    Public ReadOnly Property Command As Comando
    Public ReadOnly Property Name As String
        Get
            Return Info.Comando.Name
        End Get
    End Property
    Public ReadOnly Property Icon32 As ImageSource
        Get
            Return Info.Icon32
        End Get
    End Property
End Class
