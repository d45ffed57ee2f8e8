' Base control for the data source editors. It keeps the model in DataSource and puts a
' ViewModelClon around it as the DataContext. It exposes the bindable Credentials, FileStores,
' Engine, IsReadOnly and ShowAdditionalFunctions properties, and asks for a refresh when
' Credentials, FileStores or Engine change. Subclasses supply CopiaDataSource, which
' TestConnection uses to test a copy built from the edited values, and they may override
' CheckProperties and Options.
Imports System.Collections.ObjectModel
Imports DorsaVel.Controls
Namespace Controls
Public Class DataSourceBaseControl:Inherits UserControl

Shared Sub New
	' Overriding the metadata default makes these controls not focusable themselves unless a value
	' is set on them.
	FocusableProperty.OverrideMetadata(GetType(DataSourceBaseControl),New FrameworkPropertyMetadata(False))
End Sub
Public Shared ReadOnly ShowAdditionalFunctionsProperty As DependencyProperty=DependencyProperty.Register(NameOf(ShowAdditionalFunctions),GetType(Boolean),GetType(DataSourceBaseControl),New FrameworkPropertyMetadata(False,AddressOf OnShowAdditionalFunctionsPropertyChanged))

Public Property ShowAdditionalFunctions As Boolean
	Get
		Return CType(GetValue(ShowAdditionalFunctionsProperty),Boolean)
	End Get
	Set
		SetValue(ShowAdditionalFunctionsProperty,Value)
	End Set
End Property

Private Shared Sub OnShowAdditionalFunctionsPropertyChanged(dsbc As DataSourceBaseControl,e As DependencyPropertyChangedEventArgs)
	' The refresh happens only when the DataContext is a Clon; with any other DataContext the
	' change is ignored.
	If TypeOf dsbc.DataContext Is Clon Then dsbc.NotifySomePropertiesMightHaveChanged
End Sub

Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty=DependencyProperty.Register(NameOf(IsReadOnly),GetType(Boolean),GetType(DataSourceBaseControl),New PropertyMetadata(False))
Public Property IsReadOnly As Boolean
	Get
		Return CType(GetValue(IsReadOnlyProperty),Boolean)
	End Get
	Set
		SetValue(IsReadOnlyProperty,Value)
	End Set
End Property


Public Shared ReadOnly CredentialsProperty As DependencyProperty=DependencyProperty.Register(NameOf(Credentials),GetType(ObservableCollection(Of IVendorCredentials)),GetType(DataSourceBaseControl),New FrameworkPropertyMetadata(AddressOf OnCredentialsPropertyChanged))
Public Property Credentials As ObservableCollection(Of IVendorCredentials)
	Get
		Return GetValue(CredentialsProperty)
	End Get
	Set
		SetValue(CredentialsProperty,Value)
	End Set
End Property
Private Shared Sub OnCredentialsPropertyChanged(control As DataSourceBaseControl, e As DependencyPropertyChangedEventArgs)
	' Replacing the collection instance triggers a refresh, so values derived from it, such as
	' CredentialsNames in the BigQuery control, can be read again.
	control.NotifySomePropertiesMightHaveChanged
End Sub


Public Shared ReadOnly FileStoresProperty As DependencyProperty=DependencyProperty.Register(NameOf(FileStores),GetType(ObservableCollection(Of FileStore)),GetType(DataSourceBaseControl),New FrameworkPropertyMetadata(AddressOf OnFileStoresPropertyChanged))
Public Property FileStores As ObservableCollection(Of FileStore)
	Get
		Return GetValue(FileStoresProperty)
	End Get
	Set
		SetValue(FileStoresProperty,Value)
	End Set
End Property
Private Shared Sub OnFileStoresPropertyChanged(control As DataSourceBaseControl, e As DependencyPropertyChangedEventArgs)
	control.NotifySomePropertiesMightHaveChanged
End Sub


Public Shared ReadOnly EngineProperty As DependencyProperty=DependencyProperty.Register(NameOf(Engine),GetType(EngineContext),GetType(DataSourceBaseControl),New FrameworkPropertyMetadata(AddressOf OnEnginePropertyChanged))
Public Property Engine As EngineContext
	Get
		Return GetValue(EngineProperty)
	End Get
	Set
		SetValue(EngineProperty,Value)
	End Set
End Property
Private Shared Sub OnEnginePropertyChanged(control As DataSourceBaseControl, e As DependencyPropertyChangedEventArgs)
	control.NotifySomePropertiesMightHaveChanged
End Sub

Public Sub New
	
End Sub
Private _Datasource As IDataSource
Public Property DataSource As IDataSource
	Get
		Return _Datasource
	End Get
	Set
		_Datasource=Value
		' Each assignment replaces the DataContext with a new wrapper around the model and this
		' control, which is why subclass constructors assign DataSource before
		' InitializeComponent.
		DataContext=New ViewModelClon(Of IDataSource)(Value,Me)
	End Set
End Property

Public Overridable ReadOnly Property Options As DevExpress.Xpf.Bars.BarLinkContainerItem
	Get
		Return Nothing
	End Get
End Property

''' <summary>
''' Builds a fresh data source from the current property values. Tests and pickers use this copy, so
''' the bound model is left untouched. Each data source control overrides it: the base is no MustInherit
''' class, so that the XAML of the controls can name its root (x:Name), and it has no copy.
''' </summary>
Friend Overridable Function CopiaDataSource() As IDataSource
	Return Nothing
End Function

Public Sub TestConnection
	' The test runs on a copy, not on the bound model, and it relies on the subclass override of
	' CopiaDataSource returning a data source.
	Dim ds=CopiaDataSource
	Box(ds.TestConnection)
End Sub

Public Overridable Function CheckProperties() As Boolean
	' This is the validation hook: the base accepts everything, while overrides show a message and
	' return False at the first invalid value.
	Return True
End Function

End Class
End Namespace
