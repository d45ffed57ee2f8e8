Imports System.ComponentModel
Imports System.Dynamic
Imports System.Reflection

''' <summary>
''' Marks the properties of a view (a panel or control) that hold a value of its model: the view
''' model (<see cref="ViewModelClon(Of T)"/>) loads them from the model and saves them back to it.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class ModelProperty
    Inherits Attribute
End Class

''' <summary>
''' A view model that loads its values from a model and saves them back to it.
''' </summary>
Public Interface IViewModel
    Sub LoadModel()
    Sub SaveModel()
End Interface

''' <summary>
''' An object that has its own <see cref="Clon"/>, so the screens bound to it hear of its changes.
''' </summary>
Public Interface IClonado
    ReadOnly Property Clon As Clon
End Interface

''' <summary>
''' Base for the objects that screens bind to through their own <see cref="Clon"/>.
''' </summary>
Public Class Clonado
    Implements IClonado

    Private _Clon As Clon
    Public ReadOnly Property Clon As Clon Implements IClonado.Clon
        Get
            If _Clon Is Nothing Then _Clon = New Clon(Me)
            Return _Clon
        End Get
    End Property
End Class

''' <summary>
''' The binding source of a screen: it shows the properties of an object (a panel, a control) and
''' writes into them, and tells the bindings of each change, also of properties that don't raise
''' PropertyChanged themselves.
''' </summary>
Public Class Clon
    Inherits DynamicObject
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(target As Object)
        Me.Target = target
        Dim npc = TryCast(target, INotifyPropertyChanged)
        If npc IsNot Nothing Then AddHandler npc.PropertyChanged, Sub(s, e) RaiseEvent PropertyChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The object whose properties this one shows.
    ''' </summary>
    Public ReadOnly Property Target As Object

    ''' <summary>
    ''' This same object, for the views that bind their DataContext to "Clon".
    ''' </summary>
    Public ReadOnly Property Clon As Clon
        Get
            Return Me
        End Get
    End Property

    Private _IsBusy As Boolean
    ''' <summary>
    ''' True while a task started with <see cref="RunTask(Action)"/> runs.
    ''' </summary>
    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Private Set(value As Boolean)
            _IsBusy = value
            NotifyPropertyChanged(NameOf(IsBusy))
        End Set
    End Property

    Private Function FindProperty(name As String) As PropertyInfo
        Return Target?.GetType().GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
    End Function

    Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
        Dim p = FindProperty(binder.Name)
        If p Is Nothing OrElse Not p.CanRead Then Return False
        result = p.GetValue(Target)
        Return True
    End Function

    Public Overrides Function TrySetMember(binder As SetMemberBinder, value As Object) As Boolean
        Dim p = FindProperty(binder.Name)
        If p Is Nothing OrElse Not p.CanWrite Then Return False
        p.SetValue(Target, ConvertValue(value, p.PropertyType))
        NotifyPropertyChanged(p.Name)
        OnMemberChanged(p)
        Return True
    End Function

    Public Overrides Function GetDynamicMemberNames() As IEnumerable(Of String)
        Return Target.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Select(Function(p) p.Name)
    End Function

    ''' <summary>
    ''' Called after a binding wrote a property of the target.
    ''' </summary>
    Protected Overridable Sub OnMemberChanged(p As PropertyInfo)
    End Sub

    Friend Shared Function ConvertValue(value As Object, t As Type) As Object
        If value Is Nothing OrElse t.IsInstanceOfType(value) Then Return value
        Dim u = If(Nullable.GetUnderlyingType(t), t)
        If u.IsEnum Then Return [Enum].ToObject(u, value)
        If TypeOf value Is IConvertible AndAlso GetType(IConvertible).IsAssignableFrom(u) Then Return Convert.ChangeType(value, u)
        Return value
    End Function

    Public Sub NotifyPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>
    ''' Tells the bindings that any property may have changed (they all read their value again).
    ''' </summary>
    Public Sub NotifySomePropertiesMightHaveChanged()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Empty))
    End Sub

    ''' <summary>
    ''' Runs the action out of the UI thread; <see cref="IsBusy"/> is True meanwhile, and the
    ''' bindings read all values again when it ends.
    ''' </summary>
    Public Function RunTask(action As Action) As Task
        Return RunTask(Task.Run(action))
    End Function

    Public Async Function RunTask(work As Task) As Task
        IsBusy = True
        Try
            Await work
        Finally
            IsBusy = False
            NotifySomePropertiesMightHaveChanged()
        End Try
    End Function

End Class

''' <summary>
''' A <see cref="Clon"/> of a view that edits a model: the <see cref="ModelProperty"/> properties
''' of the view are loaded from the properties of the same name of the model, and
''' <see cref="SaveModel"/> writes them back. Until then the model is untouched.
''' </summary>
Public Class ViewModelClon(Of T)
    Inherits Clon
    Implements IViewModel

    Public Sub New(model As T, view As Object)
        Me.New(model, view, False)
    End Sub

    ''' <param name="clonar">The values are copies (CronoClone) of the model's, so editing an
    ''' object held by a property doesn't change the model before it's saved.</param>
    Public Sub New(model As T, view As Object, clonar As Boolean)
        MyBase.New(view)
        Me.Model = model
        Me.Clonar = clonar
        LoadModel()
    End Sub

    Public ReadOnly Property Model As T
    Public ReadOnly Property Clonar As Boolean

    ''' <summary>
    ''' True once a model property was changed through the view.
    ''' </summary>
    Public Property Modificado As Boolean

    Public Sub LoadModel() Implements IViewModel.LoadModel
        ModelPropertyCopy.Load(Target, Model, Clonar)
        Modificado = False
        NotifySomePropertiesMightHaveChanged()
    End Sub

    Public Sub SaveModel() Implements IViewModel.SaveModel
        ModelPropertyCopy.Save(Target, Model)
        Modificado = False
    End Sub

    Protected Overrides Sub OnMemberChanged(p As PropertyInfo)
        If p.GetCustomAttribute(Of ModelProperty)() IsNot Nothing Then Modificado = True
    End Sub

End Class

''' <summary>
''' Copies the <see cref="ModelProperty"/> properties of a view from and to the properties of the
''' same name of its model.
''' </summary>
Friend Module ModelPropertyCopy

    Private Iterator Function Pairs(view As Object, model As Object) As IEnumerable(Of (View As PropertyInfo, Model As PropertyInfo))
        If model Is Nothing OrElse view Is Nothing Then Return
        For Each vp In view.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If vp.GetCustomAttribute(Of ModelProperty)() Is Nothing Then Continue For
            Dim mp = model.GetType().GetProperty(vp.Name, BindingFlags.Public Or BindingFlags.Instance)
            If mp IsNot Nothing Then Yield (vp, mp)
        Next
    End Function

    Friend Sub Load(view As Object, model As Object, clonar As Boolean)
        For Each p In Pairs(view, model)
            If Not p.Model.CanRead OrElse Not p.View.CanWrite Then Continue For
            Dim v = p.Model.GetValue(model)
            If clonar AndAlso v IsNot Nothing AndAlso Not v.GetType().IsValueType AndAlso TypeOf v IsNot String Then v = v.CronoClone()
            p.View.SetValue(view, Clon.ConvertValue(v, p.View.PropertyType))
        Next
    End Sub

    Friend Sub Save(view As Object, model As Object)
        For Each p In Pairs(view, model)
            If Not p.View.CanRead OrElse Not p.Model.CanWrite Then Continue For
            p.Model.SetValue(model, Clon.ConvertValue(p.View.GetValue(view), p.Model.PropertyType))
        Next
    End Sub

End Module

''' <summary>
''' Base of the view models that raise PropertyChanged themselves.
''' </summary>
Public MustInherit Class ViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

End Class

''' <summary>
''' A view model of a model: its own <see cref="ModelProperty"/> properties are loaded from the model
''' and <see cref="SaveModel"/> writes them back.
''' </summary>
Public MustInherit Class ViewModel(Of T)
    Inherits ViewModel
    Implements IViewModel

    ''' <param name="clonar">The values are copies of the model's.</param>
    Protected Sub New(model As T, clonar As Boolean)
        Me.Model = model
        Me.Clonar = clonar
        LoadModel()
    End Sub

    Public ReadOnly Property Model As T
    Public ReadOnly Property Clonar As Boolean

    Public Sub LoadModel() Implements IViewModel.LoadModel
        ModelPropertyCopy.Load(Me, Model, Clonar)
        RaisePropertyChanged(String.Empty)
    End Sub

    Public Sub SaveModel() Implements IViewModel.SaveModel
        ModelPropertyCopy.Save(Me, Model)
    End Sub

End Class
