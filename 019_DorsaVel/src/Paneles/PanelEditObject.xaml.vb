' Shows a dialog panel for editing the properties of any object, set up from a
' PanelEditObjectOptions value. Callers go through the shared ShowDialog, which builds the panel
' with the private constructor and returns the Boolean from VentanaBase.MostrarVentana. The
' constructor copies the property filters, derives the label width from them, and sets the data
' context last.
Imports System.ComponentModel
Imports Sydadex.Sql
Imports DorsaVel.Controls.ObjectEditor

Namespace Paneles
Partial Class PanelEditObject
    Inherits PanelBase

    Public Property Instance As Object
    Public Property DisplayProperties As IEnumerable(Of String)
    Public Property IgnoreProperties As IEnumerable(Of String)
    Public Property PropertiesMetadata As Dictionary(Of String, PropertyDisplayMetadata)
    Public Property LabelsWidth As Double

    Private Sub New(instance As Object, options As PanelEditObjectOptions)
        MyBase.New(options.Title)
        InitializeComponent()

        Me.Instance = instance
        Me.DisplayProperties = options.DisplayProperties
        Me.IgnoreProperties = options.IgnoreProperties
        Me.PropertiesMetadata = options.PropertiesMetadata
        ' The filters must already be assigned here, because GetLongestLabelWidth reads
        ' IgnoreProperties and DisplayProperties.
        Dim minimum As Double = LabelsWidthProperty.DefaultMetadata.DefaultValue
        ' An explicit LabelsWidth wins. Otherwise the measured width is used, but never below the
        ' property's default; for example, a longest label of 80 gives 92.
        Me.LabelsWidth = If(options.LabelsWidth, Math.Max(minimum, GetLongestLabelWidth(instance)))

        Me.MinHeight = options.MinHeight
        If options.StartSize.HasValue Then
            StartSize = options.StartSize.Value
        End If

        IsHeightSizable = False
        AcceptIconVisible = False
        DataContext = New Clon(Me)
    End Sub

    Public Shared Function ShowDialog(instance As Object, options As PanelEditObjectOptions) As Boolean
        Return VentanaBase.MostrarVentana(New PanelEditObject(instance, options))
    End Function

    Private Function GetLongestLabelWidth(instance As Object) As Double
        ' Measures the colon-suffixed display names of the runtime type's public properties that
        ' pass both filters. If none are left, the result is 0 + 12 = 12.
        Return instance.GetType().
               GetProperties().
               Where(Function(prop) Not IgnoreProperties.EmptyIfNull.Contains(prop.Name)).
               Where(Function(prop) DisplayProperties Is Nothing OrElse
                                    DisplayProperties.Contains(prop.Name)).
               Select(Function(prop) (New ObjectEditorProperty(prop, instance) With {.LabelWithColon = True}).PropertyDisplayName).
               Select(Function(label) Me.GetTextWidth(label)).
               DefaultIfEmpty(0).
               Max + 12
    End Function
End Class
End Namespace
