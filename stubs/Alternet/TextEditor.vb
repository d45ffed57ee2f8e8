' Compile-only stand-in for the Alternet code editor, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Windows
Imports System.Windows.Controls
Imports Alternet.Editor

Namespace Alternet.Editor.Wpf

    ''' <summary>Text that knows whether it was changed.</summary>
    Public Interface IEdit
        Property Modified As Boolean
    End Interface

    ''' <summary>The selected range of an editor, as start and end positions.</summary>
    Public Class Selection

        Private ReadOnly Owner As TextEditor

        Public Sub New(owner As TextEditor)
            Me.Owner = owner
        End Sub

        Public Property Start As System.Drawing.Point
        Public Property [End] As System.Drawing.Point

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Start = [End]
            End Get
        End Property

        Public ReadOnly Property SelectedText As String
            Get
                If IsEmpty Then Return String.Empty
                Dim first = If(Start.Y < [End].Y OrElse (Start.Y = [End].Y AndAlso Start.X < [End].X), Start, [End])
                Dim last = If(first = Start, [End], Start)
                Dim lines = Owner.Lines
                If first.Y = last.Y Then Return lines(first.Y).Substring(first.X, last.X - first.X)
                Dim parts As New List(Of String) From {lines(first.Y).Substring(first.X)}
                For y = first.Y + 1 To last.Y - 1
                    parts.Add(lines(y))
                Next
                parts.Add(lines(last.Y).Substring(0, last.X))
                Return String.Join(vbCrLf, parts)
            End Get
        End Property

    End Class

    ''' <summary>A text editor control over a TextSource.</summary>
    Public Class TextEditor
        Inherits Control

        Public Shared ReadOnly ShowSelectionMarginProperty As DependencyProperty = DependencyProperty.Register("ShowSelectionMargin", GetType(Boolean), GetType(TextEditor))

        Public Sub New()
            Selection = New Selection(Me)
        End Sub

        Public Property ShowSelectionMargin As Boolean
            Get
                Return GetValue(ShowSelectionMarginProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowSelectionMarginProperty, value)
            End Set
        End Property

        Public Property Source As New TextSource
        Public ReadOnly Property Selection As Selection

        Public ReadOnly Property Lines As TextLines
            Get
                Return Source.Lines
            End Get
        End Property

        Public Property Text As String
            Get
                Return Source.Text
            End Get
            Set(value As String)
                Source.Text = value
            End Set
        End Property

        Public Property Position As System.Drawing.Point
            Get
                Return Source.Position
            End Get
            Set(value As System.Drawing.Point)
                Source.Position = value
            End Set
        End Property

        ''' <summary>Moves the caret to the start of the given (0-based) line.</summary>
        Public Sub GoToLine(line As Integer)
            Position = New System.Drawing.Point(0, Math.Min(Math.Max(line, 0), Lines.Count - 1))
        End Sub

        Public Function GetLineText(line As Integer) As String
            Return If(line >= 0 AndAlso line < Lines.Count, Lines(line), String.Empty)
        End Function

        ''' <summary>The word at a position, bounded by the delimiters of Lines.</summary>
        Public Function GetTextAt(point As System.Drawing.Point) As String
            Dim line = GetLineText(point.Y)
            If line.Length = 0 Then Return String.Empty
            Dim isDelimiter = Function(c As Char) Lines.DelimiterString.IndexOf(c) >= 0 OrElse Char.IsWhiteSpace(c)
            Dim x = Math.Min(Math.Max(point.X, 0), line.Length - 1)
            If isDelimiter(line(x)) AndAlso x > 0 Then x -= 1
            If isDelimiter(line(x)) Then Return String.Empty
            Dim first = x, last = x
            While first > 0 AndAlso Not isDelimiter(line(first - 1))
                first -= 1
            End While
            While last < line.Length - 1 AndAlso Not isDelimiter(line(last + 1))
                last += 1
            End While
            Return line.Substring(first, last - first + 1)
        End Function

        ''' <summary>Writes the text over the selection (or at the caret when nothing is selected).</summary>
        Public Sub ReplaceBlock(text As String, keepPosition As Boolean)
            If Not Selection.IsEmpty Then
                Dim first = If(Selection.Start.Y < Selection.End.Y OrElse (Selection.Start.Y = Selection.End.Y AndAlso Selection.Start.X < Selection.End.X), Selection.Start, Selection.End)
                Dim selected = Selection.SelectedText
                Dim all = Text
                Dim offset = 0
                For y = 0 To first.Y - 1
                    offset += Lines(y).Length + 2
                Next
                offset += first.X
                Text = all.Remove(offset, selected.Length)
                Position = first
                Selection.Start = first
                Selection.End = first
            End If
            Source.Insert(text, keepPosition)
        End Sub

    End Class

    Public Class CodeEditor
        Inherits TextEditor
    End Class

End Namespace
