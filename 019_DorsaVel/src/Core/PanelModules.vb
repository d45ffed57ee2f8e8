Imports System.Windows.Controls
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Ribbon
Imports DevExpress.Xpf.WindowsUI

Namespace Paneles

    ''' <summary>
    ''' What a panel hands to the modules it loads; a module may change the size the panel opens with.
    ''' </summary>
    Public Class PanelModuleOptions
        Public Property OverridePanelSize As Size
    End Class

    ''' <summary>
    ''' A page that a program adds to a panel of DorsaVel (a module): it saves its own changes when
    ''' the panel is accepted.
    ''' </summary>
    Public MustInherit Class PanelModuleBase
        Inherits UserControl

        ''' <summary>
        ''' False keeps the panel open (the module says why).
        ''' </summary>
        Public Overridable Function CanSaveChanges() As Boolean
            Return True
        End Function

        Public MustOverride Sub SaveChanges()

    End Class

    ''' <summary>
    ''' How a module is made: the view of the panel it stands for, the function that makes it and the
    ''' condition on which it is offered.
    ''' </summary>
    Public Class PanelModuleLoader(Of T As PanelModuleOptions)

        Private ReadOnly Constructor As Func(Of T, PanelModuleBase)
        Private ReadOnly IsAvailable As Func(Of T, Boolean)

        Public Sub New(view As Object, constructor As Func(Of T, PanelModuleBase), Optional isAvailable As Func(Of T, Boolean) = Nothing)
            Me.View = view
            Me.Constructor = constructor
            Me.IsAvailable = isAvailable
        End Sub

        ''' <summary>
        ''' The view of the panel that shows the module (a name or a value of the panel's views).
        ''' </summary>
        Public ReadOnly Property View As Object
        ''' <summary>
        ''' The position of the module among the panel's pages.
        ''' </summary>
        Public Property DisplayIndex As Integer = Integer.MaxValue

        ''' <summary>
        ''' The module, or Nothing when it isn't offered with these options.
        ''' </summary>
        Public Function Load(options As T) As PanelModuleBase
            If IsAvailable IsNot Nothing AndAlso Not IsAvailable(options) Then Return Nothing
            Return Constructor(options)
        End Function

    End Class

    ''' <summary>
    ''' A panel that takes modules: the page view their pages go to, the ribbon group of their buttons
    ''' and the property that selects the view.
    ''' </summary>
    Public Interface IPanelWithCustomModules
        ReadOnly Property ModuleSelectPropertyName As String
        ReadOnly Property RibbonGroup As RibbonPageGroup
        ReadOnly Property PageView As PageView
    End Interface

    Public Module ExtensionesDePanelModules

        ''' <summary>
        ''' Makes the modules the loaders offer, in their order: each one becomes a page of the panel
        ''' and a button of its ribbon group that selects it.
        ''' </summary>
        Public Function LoadModules(Of T As PanelModuleOptions)(panel As IPanelWithCustomModules, loaders As IEnumerable(Of PanelModuleLoader(Of T)), options As T) As IEnumerable(Of PanelModuleBase)
            Dim modules As New List(Of PanelModuleBase)
            Dim selector = panel.GetType().GetProperty(panel.ModuleSelectPropertyName)
            For Each loader In loaders.OrderBy(Function(l) l.DisplayIndex)
                Dim m = loader.Load(options)
                If m Is Nothing Then Continue For
                modules.Add(m)
                panel.PageView?.Items.Add(New PageViewItem With {.Content = m, .Tag = loader.View})
                Dim view = loader.View
                panel.RibbonGroup?.Items.Add(New BarButtonItem With {.Content = view?.ToString, .Command = New Comando(Sub() selector?.SetValue(panel, view))})
            Next
            Return modules
        End Function

        Public Function CanSaveModules(modules As IEnumerable(Of PanelModuleBase)) As Boolean
            Return modules.EmptyIfNull.All(Function(m) m.CanSaveChanges())
        End Function

        Public Sub SaveModules(modules As IEnumerable(Of PanelModuleBase))
            For Each m In modules.EmptyIfNull
                m.SaveChanges()
            Next
        End Sub

    End Module

    Public Module ExtensionesDePanelBase

        ''' <summary>
        ''' Shows the panel in a modal window; True when it was accepted.
        ''' </summary>
        Public Function ShowDialog(panel As PanelBase) As Boolean
            Return VentanaBase.MostrarVentana(panel)
        End Function

    End Module

End Namespace
