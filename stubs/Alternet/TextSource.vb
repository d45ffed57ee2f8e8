' Compile-only stand-in for the Alternet code editor, written from the callers (the programs' code and XAML); not the vendor's code.
' The text held by an editor: its lines, the caret position and the modified flag.
Imports System.Drawing
Imports Alternet.Editor.Wpf

Namespace Alternet.Editor

    ''' <summary>The lines of a text, and the characters that end a word.</summary>
    Public Class TextLines
        Inherits List(Of String)

        Public Property DelimiterString As String = " ,.;:()[]{}<>+-*/=!?""'@#" & vbTab

        Public Property Text As String
            Get
                Return String.Join(vbCrLf, Me)
            End Get
            Set(value As String)
                Clear()
                AddRange(If(value, String.Empty).Replace(vbCrLf, vbLf).Split(ChrW(10)))
            End Set
        End Property

    End Class

    ''' <summary>The text of an editor with its caret; Insert writes at the caret.</summary>
    Public Class TextSource
        Implements IEdit

        Public ReadOnly Property Lines As New TextLines From {String.Empty}
        ''' <summary>The edits that can be undone / redone, the last one at the end.</summary>
        Public Property UndoList As New List(Of Wpf.IUndoData)
        Public Property RedoList As New List(Of Wpf.IUndoData)
        Public Property Position As Point
        Public Property Modified As Boolean Implements IEdit.Modified

        Public Property Text As String
            Get
                Return Lines.Text
            End Get
            Set(value As String)
                Lines.Text = value
                Position = Point.Empty
            End Set
        End Property

        ''' <summary>Inserts the text at the caret; moves the caret behind it unless keepPosition.</summary>
        Public Sub Insert(text As String, keepPosition As Boolean)
            UndoList.Add(New Wpf.UndoData With {.Text = Me.Text, .Position = Position})
            RedoList.Clear()
            Dim y = Math.Min(Math.Max(Position.Y, 0), Lines.Count - 1)
            Dim line = Lines(y)
            Dim x = Math.Min(Math.Max(Position.X, 0), line.Length)
            Dim inserted As New TextLines With {.Text = text}
            Dim tail = line.Substring(x)
            Lines(y) = line.Substring(0, x) & inserted(0)
            For i = 1 To inserted.Count - 1
                Lines.Insert(y + i, inserted(i))
            Next
            Dim lastY = y + inserted.Count - 1
            Dim lastX = Lines(lastY).Length
            Lines(lastY) &= tail
            Modified = True
            If Not keepPosition Then Position = New Point(lastX, lastY)
        End Sub

        ''' <summary>Inserts whole lines at the caret line.</summary>
        Public Sub InsertBlock(block As String(), keepPosition As Boolean, selectBlock As Boolean)
            Insert(String.Join(vbCrLf, block), keepPosition)
        End Sub

    End Class

End Namespace

Namespace Alternet.Editor.Wpf

    ''' <summary>One undoable edit: the text and caret before it.</summary>
    Public Interface IUndoData
        ReadOnly Property Text As String
        ReadOnly Property Position As Point
    End Interface

    Public Class UndoData
        Implements IUndoData
        Public Property Text As String Implements IUndoData.Text
        Public Property Position As Point Implements IUndoData.Position
    End Class

End Namespace
