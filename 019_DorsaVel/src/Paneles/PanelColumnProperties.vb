Imports DevExpress.Xpf.Ribbon
Imports DevExpress.Xpf.WindowsUI

Namespace Paneles

    ''' <summary>
    ''' The pages of the column properties.
    ''' </summary>
    Public Enum VistasPropiedadesColumna
        ReportClassic
        InputData
    End Enum

    ''' <summary>
    ''' What the column properties hand to their modules: the column, and the query it belongs to
    ''' (Nothing for a column shown outside a query).
    ''' </summary>
    Public Class PanelColumnPropertiesModuleOptions
        Inherits PanelModuleOptions
        Public Property Column As QueryColumn
        Public Property Query As Query
    End Class

    ''' <summary>
    ''' Base of a page of the column properties: the column it edits. A page writes its values into the
    ''' column in SaveChanges.
    ''' </summary>
    Public Class PanelColumnPropertiesModuleBase
        Inherits PanelModuleBase

        Public Sub New()
        End Sub

        Public Sub New(column As QueryColumn)
            Me.Column = column
        End Sub

        Public ReadOnly Property Column As QueryColumn

        Public Overrides Sub SaveChanges()
        End Sub

    End Class

    ''' <summary>
    ''' The properties of a query column: a page per module the program registered (the programs add
    ''' their own, e.g. BellaLin's style and data input pages), saved together when accepted.
    ''' </summary>
    Public Class PanelColumnProperties
        Inherits PanelBase
        Implements IPanelWithCustomModules

        Private Shared ReadOnly RegisteredModules As New List(Of PanelModuleLoader(Of PanelColumnPropertiesModuleOptions))

        Public Shared Sub RegisterModule(moduleLoader As PanelModuleLoader(Of PanelColumnPropertiesModuleOptions))
            RegisteredModules.Add(moduleLoader)
        End Sub

        Private ReadOnly Modules As IEnumerable(Of PanelModuleBase)
        Private ReadOnly _RibbonGroup As New RibbonPageGroup
        Private ReadOnly _PageView As New PageView

        Private Sub New(column As QueryColumn, query As Query)
            MyBase.New(ValmeZo.Language.Literals.ColumnProperties)
            RibbonPageGroups.Add(_RibbonGroup)
            Items.Add(New ScrollViewer With {.Content = _PageView})
            Dim options As New PanelColumnPropertiesModuleOptions With {.Column = column, .Query = query, .OverridePanelSize = New Size(520, 480)}
            Modules = LoadModules(Me, RegisteredModules, options)
            StartSize = options.OverridePanelSize
            AcceptIconVisible = False
        End Sub

        Public Property SelectedView As VistasPropiedadesColumna

        Public ReadOnly Property ModuleSelectPropertyName As String Implements IPanelWithCustomModules.ModuleSelectPropertyName
            Get
                Return NameOf(SelectedView)
            End Get
        End Property

        Public ReadOnly Property RibbonGroup As RibbonPageGroup Implements IPanelWithCustomModules.RibbonGroup
            Get
                Return _RibbonGroup
            End Get
        End Property

        Public ReadOnly Property PageView As PageView Implements IPanelWithCustomModules.PageView
            Get
                Return _PageView
            End Get
        End Property

        Public Overrides Function GuardarCambios() As Boolean
            If Not CanSaveModules(Modules) Then Return False
            SaveModules(Modules)
            Return True
        End Function

        ''' <summary>
        ''' Edits the column; True when accepted (the modules then wrote their values into it).
        ''' </summary>
        Public Shared Function Show(column As QueryColumn, Optional query As Query = Nothing) As Boolean
            Return VentanaBase.MostrarVentana(New PanelColumnProperties(column, query))
        End Function

    End Class

End Namespace
