' Modal panel for editing a DatabaseTarget. Show either creates a new target from a type that
' derives from DatabaseTarget, or works on a CronoClone of an existing target. ShowInternal runs
' the dialog and returns the edited target as a result only when it is accepted. Otherwise it
' returns PanelResult.Cancelled.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Namespace Paneles
Partial Public Class PanelExportTarget
    Inherits PanelBase

    Public ReadOnly Property Target As Common.DatabaseTarget

    ''' <summary>
    ''' The constructor is private, so the panel is reached only through the shared Show methods.
    ''' The starting size is set to the minimum width and height.
    ''' </summary>
    Private Sub New(target As DatabaseTarget)
        MyBase.New(Common.Language.Literals.BbddTarget)
        InitializeComponent()
        _Target = target
        StartSize = New System.Windows.Size(MinWidth, MinHeight)
        MostrarBtnCancelar = True
        AcceptIconVisible = False
        DataContext = New Clon(Me)
    End Sub

    ''' <summary>
    ''' A type that does not inherit or implement DatabaseTarget is rejected with Cancelled, and no
    ''' dialog is shown.
    ''' </summary>
    Public Shared Function Show(targetType As Type) As PanelResult(Of DatabaseTarget)
        If targetType.InheritsOrImplements(GetType(DatabaseTarget)) Then
            Return ShowInternal(CType(targetType.Create(Nothing), DatabaseTarget))
        End If
        Return PanelResult(Of DatabaseTarget).Cancelled
    End Function

    ''' <summary>
    ''' The dialog edits the object returned by CronoClone, not the target passed in.
    ''' </summary>
    Public Shared Function Show(target As DatabaseTarget) As PanelResult(Of DatabaseTarget)
        Return ShowInternal(target.CronoClone)
    End Function

    Private Shared Function ShowInternal(target As DatabaseTarget) As PanelResult(Of DatabaseTarget)
        If New PanelExportTarget(target).ShowDialog Then
            Return New PanelResult(Of DatabaseTarget)(target, True)
        End If
        Return PanelResult(Of DatabaseTarget).Cancelled
    End Function

End Class
End Namespace
