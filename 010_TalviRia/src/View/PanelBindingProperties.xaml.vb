' Edits one binding properties object in a dialog, with the panel's Type choosing which of three
' property objects is current. The constructor puts the given object into the slot matching its
' runtime type and remembers its Type. Once the panel is loaded, Type is set back to that start
' value if it differs. Show hands back the current object when the dialog is confirmed, and the
' original object otherwise.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.ExtensionesDeFrameworkElement
Imports DorsaVel.Paneles
Imports DorsaVel.Paneles.PanelBase

Namespace View

    Partial Public Class PanelBindingProperties

        Inherits PanelBase

        Public Property Type As SiteTypes

        Public ReadOnly Property CurrentProperties As IBindingProperties
            Get
                ' Any Type other than LocalSite or WebSite maps to the BellaLinServerProperties
                ' object.
                If Me.Type = SiteTypes.LocalSite Then
                    Return Me.SiteProperties
                ElseIf Me.Type = SiteTypes.WebSite Then
                    Return Me.SydadexWebSiteProperties
                Else
                    Return Me.BellaLinServerProperties
                End If
            End Get
        End Property

        Public ReadOnly Property SiteProperties As New SiteBindingProperties

        Public ReadOnly Property BellaLinServerProperties As New BellaLinServerProperties
        Public ReadOnly Property SydadexWebSiteProperties As New SydadexWebSiteProperties

        Private _startType As SiteTypes

        Private Sub New(props As IBindingProperties)
            MyBase.New(Literals.SiteProperties)
            Me.InitializeComponent()
            Me._startType = props.Type

            If TypeOf props Is SiteBindingProperties Then
                Me._SiteProperties = DirectCast(props, SiteBindingProperties)
            ElseIf TypeOf props Is SydadexWebSiteProperties Then
                Me._SydadexWebSiteProperties = DirectCast(props, SydadexWebSiteProperties)
            Else
                Me._BellaLinServerProperties = DirectCast(props, BellaLinServerProperties)
            End If

            Me.StartSize = New Size(500, MyBase.MinHeight)
            Me.IsHeightSizable = False
            Me.DataContext = New Clon(Me)
        End Sub

        Public Sub OnLoaded() Handles Me.Loaded
            If Me._startType <> Me.Type Then

                Me.Type = Me._startType
                Me.NotifySomePropertiesMightHaveChanged()
            End If
        End Sub

        Public Shared Function Show(props As IBindingProperties) As IBindingProperties
            Dim panel As New PanelBindingProperties(props)

            ' If the user changed Type, the returned object differs from the one passed in. For
            ' example, website properties switched to LocalSite return the panel's own
            ' SiteBindingProperties.
            If VentanaBase.MostrarVentana(panel) Then
                Return panel.CurrentProperties
            Else
                Return props
            End If
        End Function

    End Class

End Namespace
