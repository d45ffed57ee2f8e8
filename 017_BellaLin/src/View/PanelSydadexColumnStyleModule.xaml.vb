' Edits the display flags of one ValmeZo.QueryColumn. The constructor copies them from the column,
' and SaveChanges writes them back after the base class has saved its own settings.
Namespace BellaLin.View
Public Class PanelSydadexColumnStyleModule

#Region "Propiedades"

    Public Property IsFilteringWhenSelected As Boolean

    Public Property IsHierarchyLevel As Boolean

    Public Property IsColumnVisible As Boolean

    Public Property IsExcelReplicationColumn As Boolean

    Public ReadOnly Property IsHierarchyLevelEnabled As Boolean

#End Region

#Region "Constructor"

    Public Sub New(col As ValmeZo.QueryColumn)

        MyBase.New(col)

        InitializeComponent()
        ' The hierarchy-level option is disabled for measure columns. This read-only auto property
        ' can only be set through its backing field.
        Me._IsHierarchyLevelEnabled = Not col.IsMeasure
        Me.IsFilteringWhenSelected = col.IsFilteringWhenSelected
        Me.IsHierarchyLevel = col.IsHierarchyLevel
        Me.IsColumnVisible = col.Visible
        Me.IsExcelReplicationColumn = col.IsExcelReplicationColumn

    End Sub

#End Region

#Region "Métodos Públicos"

    Public Overrides Sub SaveChanges()

        MyBase.SaveChanges()

        With Column
            .IsFilteringWhenSelected = Me.IsFilteringWhenSelected
            .IsHierarchyLevel = Me.IsHierarchyLevel
            .Visible = IsColumnVisible
            .IsExcelReplicationColumn = Me.IsExcelReplicationColumn
        End With

    End Sub

#End Region

End Class
End Namespace
