Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Sql

Namespace BellaLin.View

    ''' <summary>
    ''' A control that shows the catalog tree of a dashboard.
    ''' </summary>
    Public Interface ICatalogView
        Function TreeViewCatalog() As TreeView
    End Interface

    ''' <summary>
    ''' A control with a catalog tree that can bring a business item into view.
    ''' </summary>
    Public Interface IControlWithCatalogView
        Inherits ICatalogView
        Sub OnLocalizeBussinesItem()
    End Interface

    ''' <summary>
    ''' Receives business items, expressions and functions on business items from the catalog, to put them into a query.
    ''' </summary>
    Public Interface IExpressionReceiver
        Inherits DorsaVel.Reports.IBusinessItemReceiver
        Sub RecibirExpresion(exp As IExpression)
        Sub ReceiveFunction(bi As ICommonBusinessItem, op As CustomSqlFunctions)
    End Interface

End Namespace
