' Provides a dialog panel for editing the name, format and SQL formula of a user business item.
' Every assignment to SQL parses the text against the dashboard's catalog and keeps the resulting
' expression. Saving checks the name and SQL with the catalog, then checks the expression's
' parameters. It then stores the expression, rewritten with GUIDs, as the item's definition before
' calling the base save. Objects, expressions and function patterns picked elsewhere are inserted
' into the formula editor, and focus then returns to the editor. The panel is opened through
' EditUserBusinessItem.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports DevExpress.Data.Filtering
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DevExpress.Xpf.Editors
Imports DorsaVel.Reports

Namespace BellaLin.View
Public Class PanelUserBusinessItemProperties
    Inherits PanelBase
    Implements IExpressionReceiver


    Property SelectedView As ViewsPanelUserBusinessItemProperties

    <ModelProperty>
    Public Property Name As String
    <ModelProperty>
    Property Format As IFormat

    Dim Expression As Sql.IExpression

    Public Overloads Property SQL As String
        Get
            Return _SQL
        End Get
        Set
            _SQL = Value
            ' The parse uses Catalog, which reads the dashboard field, so the dashboard must be
            ' set before SQL is assigned.
            Expression = Value.TryToExpression(catalog)
        End Set
    End Property
    Dim _SQL As String

    ReadOnly Property AllowFolders As Boolean = False

    ReadOnly Property Catalog As ICommonCatalog
        Get
            Return dashboard.Catalogo
        End Get
    End Property

    Private ReadOnly dashboard As Common.Dashboard
    Private ReadOnly UserBusinessItem As UserBusinessItem
    Private Sub New(userBusinessItem As UserBusinessItem, dashboard As Common.Dashboard)
        MyBase.New(Common.Language.Literals.ItemProperties)

        InitializeComponent()
        Me.UserBusinessItem = userBusinessItem
        Me.dashboard = dashboard
        ' Must come after the dashboard assignment above, because the SQL setter parses the text
        ' against Catalog.
        Me.SQL = userBusinessItem?.Definition.RenreVoWithoutUnnecessaryGuids
        StartSize = New Size(830, 480)
        AcceptIconVisible = False
        EstablecerViewModel(userBusinessItem, False)
    End Sub

    Property VerifyCommand As New Wpf.Comando(AddressOf Verify)
    Private Sub Verify()
        Common.UserInteraction.Box(VerificarFormula())
    End Sub
    Function VerificarFormula() As Common.ExecutionResult
        Return Catalog.VerifyObjectNameAndSql(Name, SQL)
    End Function

    ''' <summary>
    ''' Any failed check returns False before the definition is assigned, so the item keeps its
    ''' previous definition. Exceptions are reported to the user and also return False.
    ''' </summary>
    Public Overrides Function GuardarCambios() As Boolean
        Try
            Dim v = VerificarFormula()
            If v.Style <> MessageStyle.Valid Then
                UserInteraction.Box(v)
                Return False
            End If
            If Not Me.Expression.CheckExpressionParameters(dashboard, Catalog) Then
                Return False
            End If
            UserBusinessItem.Definition = Me.Expression.RenreVoWithGuids.ToExpression(Catalog)
            Return MyBase.GuardarCambios()
        Catch ex As Exception
            Common.UserInteraction.Box(Common.Language.Literals.ThereWasAnErrorDuringObjectVerification, ex)
            Return False
        End Try
    End Function

    Sub RecibirObjeto(o As Common.ICommonBusinessItem) Implements IExpressionReceiver.RecibirObjeto
        ' Dropping the item being edited onto its own formula is ignored, so a definition cannot
        ' reference itself this way.
        If o Is UserBusinessItem Then Return
        Dim uname = o.UniqueName
        InsertText(uname)
    End Sub

    Sub RecibirExpresion(exp As Sql.IExpression) Implements IExpressionReceiver.RecibirExpresion
        InsertText(exp.RenreVo)
    End Sub

    Sub ReceiveFunction(bi As ICommonBusinessItem, op As CustomSqlFunctions) Implements IExpressionReceiver.ReceiveFunction
        Dim pattern As String = Nothing
        ' The countdistinct pattern uses the unique name twice, as {0} and {1}; the other patterns
        ' use only {0}.
        If op = CustomSqlFunctions.countdistinct Then
            pattern = String.Format(op.GetEnumAttribute(Of PatternAttribute).Pattern, bi.UniqueName, bi.UniqueName)
        Else
            pattern = String.Format(op.GetEnumAttribute(Of PatternAttribute).Pattern, bi.UniqueName)
        End If

        Me.txtFormula.Source.Insert(pattern, False)
        ' Focus is queued at Render priority rather than set directly, so it moves to the editor
        ' after the current event handling has finished.
        Me.Dispatcher.BeginInvoke(New Action(Sub()
                                      txtFormula.Focus()
                                  End Sub), System.Windows.Threading.DispatcherPriority.Render)

    End Sub

    Private Sub InsertText(text As String)
        Me.txtFormula.Source.Insert(text, False)
        Me.Dispatcher.BeginInvoke(New Action(Sub()
                                      txtFormula.Focus()
                                  End Sub), System.Windows.Threading.DispatcherPriority.Render)
    End Sub


    ''' <summary>
    ''' Returns True only when MostrarVentana reports success for the dialog built around bi and
    ''' dashboard.
    ''' </summary>
    Shared Function EditUserBusinessItem(bi As UserBusinessItem, dashboard As Common.Dashboard)
        If VentanaBase.MostrarVentana(New PanelUserBusinessItemProperties(bi, dashboard)) Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
End Namespace
