' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports DevExpress.Xpf.Grid
Imports DevExpress.Mvvm

Namespace DevExpress.Mvvm
    ''' <summary>A span of time between Start and End.</summary>
    Public Structure TimeSpanRange
        Public Sub New(start As TimeSpan, [end] As TimeSpan)
            Me.Start = start
            Me.End = [end]
        End Sub
        Public ReadOnly Property Start As TimeSpan
        Public ReadOnly Property [End] As TimeSpan
    End Structure

End Namespace

Namespace DevExpress.Xpf.Gantt
    Public Class GanttView
        Inherits DataViewBase
        Public Shared ReadOnly NameMappingProperty As DependencyProperty = DependencyProperty.Register("NameMapping", GetType(String), GetType(GanttView))
        Public Property NameMapping As String
            Get
                Return GetValue(NameMappingProperty)
            End Get
            Set(value As String)
                SetValue(NameMappingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly StartDateMappingProperty As DependencyProperty = DependencyProperty.Register("StartDateMapping", GetType(String), GetType(GanttView))
        Public Property StartDateMapping As String
            Get
                Return GetValue(StartDateMappingProperty)
            End Get
            Set(value As String)
                SetValue(StartDateMappingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly FinishDateMappingProperty As DependencyProperty = DependencyProperty.Register("FinishDateMapping", GetType(String), GetType(GanttView))
        Public Property FinishDateMapping As String
            Get
                Return GetValue(FinishDateMappingProperty)
            End Get
            Set(value As String)
                SetValue(FinishDateMappingProperty, value)
            End Set
        End Property
        Public Shared ReadOnly KeyFieldNameProperty As DependencyProperty = DependencyProperty.Register("KeyFieldName", GetType(String), GetType(GanttView))
        Public Property KeyFieldName As String
            Get
                Return GetValue(KeyFieldNameProperty)
            End Get
            Set(value As String)
                SetValue(KeyFieldNameProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ParentFieldNameProperty As DependencyProperty = DependencyProperty.Register("ParentFieldName", GetType(String), GetType(GanttView))
        Public Property ParentFieldName As String
            Get
                Return GetValue(ParentFieldNameProperty)
            End Get
            Set(value As String)
                SetValue(ParentFieldNameProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ZoomProperty As DependencyProperty = DependencyProperty.Register("Zoom", GetType(TimeSpan), GetType(GanttView))
        Public Property Zoom As TimeSpan
            Get
                Return GetValue(ZoomProperty)
            End Get
            Set(value As TimeSpan)
                SetValue(ZoomProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ZoomRangeProperty As DependencyProperty = DependencyProperty.Register("ZoomRange", GetType(TimeSpanRange), GetType(GanttView))
        Public Property ZoomRange As TimeSpanRange
            Get
                Return GetValue(ZoomRangeProperty)
            End Get
            Set(value As TimeSpanRange)
                SetValue(ZoomRangeProperty, value)
            End Set
        End Property
        Public Event CustomRowAppearance As CustomRowAppearanceEventHandler
        Public Sub FitDataToWidth(margin As Double)
        End Sub
    End Class

    Public Class GanttControl
        Inherits DataControlBase
        Public Shared ReadOnly ViewProperty As DependencyProperty = DependencyProperty.Register("View", GetType(GanttView), GetType(GanttControl))
        Public Property View As GanttView
            Get
                Return GetValue(ViewProperty)
            End Get
            Set(value As GanttView)
                SetValue(ViewProperty, value)
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.Xpf.Gantt.Native
    Public Class GanttScrollBarContainer
        Inherits ContentControl
    End Class

End Namespace

Namespace DevExpress.Xpf.WindowsUI
    Public Class PageView
        Inherits ItemsControl
    End Class

    Public Class PageViewItem
        Inherits ContentControl
    End Class

End Namespace

Namespace DevExpress.Spreadsheet
    ''' <summary>A worksheet held in memory: a name and its cell values.</summary>
    Public Class Worksheet
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Public ReadOnly Property Cells As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        ''' <summary>
        ''' Only cell values are copied here, and all present values are cleared first; a DevExpress
        ''' worksheet copy also brings formatting and other sheet content.
        ''' </summary>
        Public Sub CopyFrom(source As Worksheet)
            Cells.Clear()
            For Each cell In source.Cells
                Cells(cell.Key) = cell.Value
            Next
        End Sub
    End Class

    Public Class WorksheetCollection
        Inherits Collection(Of Worksheet)
        Public Overloads Function Add() As Worksheet
            Return Add("Sheet" & (Count + 1))
        End Function
        Public Overloads Function Add(name As String) As Worksheet
            Dim sheet As New Worksheet(name)
            MyBase.Add(sheet)
            Return sheet
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As WorksheetCollection = New WorksheetCollection
    End Class

End Namespace

Namespace DevExpress.Xpf.Spreadsheet
    Public Class SpreadsheetControl
        Inherits Control
        Implements IDisposable
        Public Property Document As DevExpress.Spreadsheet.Workbook
        Public Sub CreateNewDocument()
            Document = New DevExpress.Spreadsheet.Workbook
            Document.Worksheets.Add()
        End Sub
        ''' <summary>
        ''' No file is read in this stub. The result is a new workbook with one empty sheet named
        ''' after the file name without its extension ("Q3.xlsx" gives a sheet "Q3"), unlike
        ''' DevExpress, which loads the file's sheets and cells.
        ''' </summary>
        Public Sub LoadDocument(path As String)
            Document = New DevExpress.Spreadsheet.Workbook
            Document.Worksheets.Add(IO.Path.GetFileNameWithoutExtension(path))
        End Sub
        ''' <summary>
        ''' Nothing is written here, unlike DevExpress, which saves the document to the path.
        ''' </summary>
        Public Sub SaveDocument(path As String)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Document = Nothing
        End Sub
    End Class

End Namespace

Namespace DevExpress.Xpf.Printing
    Public Class LinkBase
    End Class

    Public Class TemplatedLink
        Inherits LinkBase
    End Class

    Public Class PageBreakInfo
        Public Sub New(link As LinkBase)
            Me.Link = link
        End Sub
        Public Property Link As LinkBase
        Public Property PageBreakAfter As Boolean
    End Class

    Public Class CompositeLink
        Inherits LinkBase
        Public Sub New(links As IEnumerable(Of TemplatedLink))
            Me.Links.AddRange(links)
        End Sub
        Public ReadOnly Property Links As List(Of TemplatedLink) = New List(Of TemplatedLink)
        Public ReadOnly Property PageBreaks As List(Of PageBreakInfo) = New List(Of PageBreakInfo)
    End Class

End Namespace

