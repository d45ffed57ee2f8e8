' Models ETL environments, each with a name, default flag, replacements, data source and
' background colour. They are held in EtlEnvironments, an observable collection that links every
' item back to itself and tracks the single active environment. Changes to the active environment
' raise a Reset collection change followed by EntornoActivoCambiado.
Imports Sydadex.Sql
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

Public Class EtlEnvironmentOld
    Implements IEnvironmentOld

    ''' <summary>
    ''' Back-reference set by EtlEnvironments on insertion. The IsDefault setter with True, Duplicar
    ''' and EliminarEntorno dereference it, so the environment must belong to a collection before
    ''' those calls.
    ''' </summary>
    Public Entornos As EtlEnvironments

    Public ReadOnly Property EsEntornoActivo As Boolean
        Get
            ' When Entornos is null the comparison is Nothing Is Me, which yields False.
            Return Entornos?.EntornoActivo Is Me
        End Get
    End Property

#Region "Nombre"
    Public Event NameChanged As EventHandler
    Private _Name As String
    Public Property Name As String Implements IEnvironmentOld.Name
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            RaiseEvent NameChanged(Me, EventArgs.Empty)
        End Set
    End Property
#End Region

#Region "Is default?"
    Public Event IsDefaultChanged As EventHandler

    Private _IsDefault As Boolean
    Public Property IsDefault As Boolean Implements IEnvironmentOld.IsDefault
        Get
            Return _IsDefault
        End Get
        Set(value As Boolean)
            ' Setting True clears the flag on the others returned by ExceptOne, keeping one
            ' default. Setting False touches only this environment, so the nested False
            ' assignments do not cascade.
            If value Then
                Entornos.ExceptOne(Me).ForEach(Sub(e) e.IsDefault = False)
            End If
            _IsDefault = value
            RaiseEvent IsDefaultChanged(Me, EventArgs.Empty)
        End Set
    End Property
#End Region

    Public Sub New()
    End Sub

    Public Property Replacements As List(Of IReplacement) Implements IEnvironmentOld.Replacements
    Public Property Datasource As IDataSource Implements IEnvironmentOld.Datasource

    Public Event BackgroundColorChanged(ByVal newColor As NamedColor)

    Private _BackgroundColor As NamedColor
    Public Property BackgroundColor As NamedColor Implements IEnvironmentOld.BackgroundColor
        Get
            ' The getter never returns null or a transparent colour; both fall back to white.
            If _BackgroundColor Is Nothing OrElse _BackgroundColor.IsTransparent Then Return NamedColors.White
            Return _BackgroundColor
        End Get
        Set(value As NamedColor)
            _BackgroundColor = value
            ' The event passes the getter's value, so assigning Nothing or a transparent colour
            ' reports white.
            RaiseEvent BackgroundColorChanged(Me.BackgroundColor)
        End Set
    End Property

    Public Function Duplicar() As EtlEnvironmentOld
        Dim nuevo = New EtlEnvironmentOld() With {.BackgroundColor = Me.BackgroundColor}
        ' The data source is rebuilt by serializing and deserializing it, rather than being
        ' assigned by reference.
        If Datasource IsNot Nothing Then nuevo.Datasource = Datasource.SydadexSerialize.SydadexDeserialize(Of IDataSource)
        nuevo.Replacements = Replacements?.SydadexClone
        ' The name comes from NextAvaliableName over the existing names, starting from this one.
        ' The copy is not added to the collection here, and IsDefault stays False.
        nuevo.Name = Entornos.NextAvaliableName(Function(e) e.Name, Name)
        Return nuevo
    End Function

    Public Sub EliminarEntorno()
        ' The active pointer is cleared first, so EntornoActivo is not left on an environment that
        ' is no longer in the list.
        If Me Is Entornos.EntornoActivo Then
            Entornos.EntornoActivo = Nothing
        End If
        Entornos.Remove(Me)
    End Sub
End Class

Public Class EntornoActivoCambiadoEventArgs
    Inherits System.EventArgs

    Public Property OldEntorno As EtlEnvironmentOld
    Public Property NewEntorno As EtlEnvironmentOld
    Public Sub New(old As EtlEnvironmentOld, nuevo As EtlEnvironmentOld)
        OldEntorno = old
        NewEntorno = nuevo
    End Sub
End Class

Public Class EtlEnvironments
    Inherits ObservableCollection(Of EtlEnvironmentOld)

    ''' <summary>
    ''' Every Add or Insert passes through here, so items added that way always get their
    ''' back-reference.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As EtlEnvironmentOld)
        item.Entornos = Me
        MyBase.InsertItem(index, item)
    End Sub

    ''' <summary>
    ''' Items.Add bypasses InsertItem, so the back-reference is set by hand. Listeners get one Count
    ''' change and one Reset for the whole batch instead of one event per item.
    ''' </summary>
    Public Sub AddRange(ents As IEnumerable(Of EtlEnvironmentOld))
        For Each ent In ents
            ent.Entornos = Me
            Me.Items.Add(ent)
        Next
        OnPropertyChanged(New PropertyChangedEventArgs("Count"))
        RaiseCollectionChanged()
    End Sub

    Public Event EntornoActivoCambiado(e As EntornoActivoCambiadoEventArgs)

    Private _EntornoActivo As EtlEnvironmentOld
    Public Property EntornoActivo As EtlEnvironmentOld
        Get
            Return _EntornoActivo
        End Get
        Set(value As EtlEnvironmentOld)
            ' The old value is captured before it is overwritten. Both events fire even when the
            ' same environment is assigned again.
            Dim args = New EntornoActivoCambiadoEventArgs(_EntornoActivo, value)
            _EntornoActivo = value
            RaiseCollectionChanged()
            RaiseEvent EntornoActivoCambiado(args)
        End Set
    End Property

    ''' <summary>
    ''' With no active environment the colour is white, matching the per-environment fallback.
    ''' </summary>
    Public Function CurrentBackgroundColor() As NamedColor
        If EntornoActivo Is Nothing Then Return NamedColors.White
        Return EntornoActivo.BackgroundColor
    End Function

    Public Sub Duplicar(e As EtlEnvironmentOld)
        Dim nuevo = e.Duplicar()
        Add(nuevo)
    End Sub

    Friend Sub RaiseCollectionChanged()
        Me.OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub

    ''' <summary>
    ''' Returns the same instance it was given, after adding it.
    ''' </summary>
    Public Function NuevoEntorno(entorno As EtlEnvironmentOld) As EtlEnvironmentOld
        Add(entorno)
        Return entorno
    End Function
End Class
