' Shows the platform's file and folder dialogs from option objects and turns the choice into a
' FileInfo or DirectoryInfo. OpenFileDialog and SaveFileDialog create the Win32 dialog and set
' their own flags, then FileDialogHelper.Apply copies the shared options onto it before the dialog
' is shown owned by CallingWindow. A cancelled dialog gives Nothing, or an empty list when several
' files are chosen.
Imports System.Windows.Interop

''' <summary>
''' What the file and folder dialogs start with.
''' </summary>
Public Class FileDialogOptions
    Public Property Title As String
    Public Property InitialDirectory As DirectoryInfo
    Public Property DefaultFileName As String
    Public Property DefaultExtension As FileExtensions?
    ''' <summary>
    ''' The extensions offered as filters (all files when none).
    ''' </summary>
    Public Property Extensions As IEnumerable(Of FileExtensions)
    Public Property CallingWindow As Window
End Class

Public Class OpenFileDialogOptions
    Inherits FileDialogOptions
    Public Property IsMultiselect As Boolean
    Public Property CheckFileExists As Boolean = True
End Class

Public Class SaveFileDialogOptions
    Inherits FileDialogOptions
End Class

Public Class SelectFolderDialogOptions
    Inherits FileDialogOptions
End Class

Friend Module FileDialogHelper

    ''' <summary>
    ''' Each option is copied only when it is set, so the dialog keeps its own default for the rest;
    ''' Nothing options leave the dialog as created.
    ''' </summary>
    Friend Sub Apply(dlg As Microsoft.Win32.FileDialog, o As FileDialogOptions)
        If o Is Nothing Then Return
        If o.Title IsNot Nothing Then dlg.Title = o.Title
        If o.InitialDirectory IsNot Nothing Then dlg.InitialDirectory = o.InitialDirectory.FullName
        If o.DefaultFileName IsNot Nothing Then dlg.FileName = o.DefaultFileName
        Dim exts = o.Extensions.EmptyIfNull.ToList
        If o.DefaultExtension.HasValue Then
            ' DefaultExt is taken from the extension's filter: the text after the last bar, then
            ' the first pattern before a semicolon, with the leading asterisk removed. A filter
            ' such as "CSV|*.csv;*.txt" gives ".csv".
            dlg.DefaultExt = o.DefaultExtension.Value.ToFilter().Split("|"c).Last().Split(";"c).First().TrimStart("*"c)
            ' A missing default extension goes in first, so it becomes the first filter, which is
            ' the one the dialog starts on.
            If Not exts.Contains(o.DefaultExtension.Value) Then exts.Insert(0, o.DefaultExtension.Value)
        End If
        ' With no extensions and no default, Filter stays unset and every file is listed.
        If exts.Any Then dlg.Filter = exts.ToFilter()
    End Sub

End Module

''' <summary>
''' The open-file dialog.
''' </summary>
Public Class OpenFileDialog

    Public Shared Function CreateNew(o As OpenFileDialogOptions) As Microsoft.Win32.OpenFileDialog
        ' Unlike Apply, this reads o directly, so o must not be Nothing.
        Dim dlg As New Microsoft.Win32.OpenFileDialog With {.Multiselect = o.IsMultiselect, .CheckFileExists = o.CheckFileExists}
        Apply(dlg, o)
        Return dlg
    End Function

    ''' <summary>
    ''' The file chosen (Nothing when cancelled).
    ''' </summary>
    Public Shared Function SelectFile(o As OpenFileDialogOptions) As FileInfo
        Dim dlg = CreateNew(o)
        ' ShowDialog returns a nullable Boolean, and only True counts as a choice; False and
        ' Nothing both give Nothing.
        If dlg.ShowDialog(o.CallingWindow) = True Then Return New FileInfo(dlg.FileName)
        Return Nothing
    End Function

    Public Shared Function SelectMultipleFiles(o As OpenFileDialogOptions) As IEnumerable(Of FileInfo)
        ' The flag is set on the caller's options object and stays set after the call.
        o.IsMultiselect = True
        Dim dlg = CreateNew(o)
        If dlg.ShowDialog(o.CallingWindow) = True Then Return dlg.FileNames.Select(Function(f) New FileInfo(f)).ToList
        ' Cancel gives an empty sequence rather than Nothing, so callers can loop over the result
        ' directly.
        Return Enumerable.Empty(Of FileInfo)
    End Function

End Class

''' <summary>
''' The save-file dialog.
''' </summary>
Public Class SaveFileDialog

    ''' <summary>
    ''' The file to save as a file of the extension (Nothing when cancelled).
    ''' </summary>
    Public Shared Function SelectFile(ext As FileExtensions) As FileInfo
        ' Only the default extension is set, so Apply offers it as the single filter.
        Return SelectFile(New SaveFileDialogOptions With {.DefaultExtension = ext})
    End Function

    Public Shared Function SelectFile(o As SaveFileDialogOptions) As FileInfo
        Dim dlg As New Microsoft.Win32.SaveFileDialog
        Apply(dlg, o)
        If dlg.ShowDialog(o.CallingWindow) = True Then Return New FileInfo(dlg.FileName)
        Return Nothing
    End Function

End Class

''' <summary>
''' The folder dialog.
''' </summary>
Public Class SelectFolderDialog

    Public Shared Function SelectFolder(o As SelectFolderDialogOptions) As DirectoryInfo
        ' Only Title and InitialDirectory apply here; Extensions, DefaultExtension and
        ' DefaultFileName are not used.
        Dim dlg As New Microsoft.Win32.OpenFolderDialog
        If o.Title IsNot Nothing Then dlg.Title = o.Title
        If o.InitialDirectory IsNot Nothing Then dlg.InitialDirectory = o.InitialDirectory.FullName
        If dlg.ShowDialog(o.CallingWindow) = True Then Return New DirectoryInfo(dlg.FolderName)
        Return Nothing
    End Function

End Class
