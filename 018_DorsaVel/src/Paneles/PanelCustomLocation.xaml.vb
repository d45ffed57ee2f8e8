' Implements a panel where the user types or picks a file or directory location, either on local
' disk or on a document server, and confirms it. The shared ShowFile and ShowDirectory entry
' points build the panel, show it through VentanaBase.MostrarVentana and return the parsed
' location or the caller's default. All state lives in the Localizator text: pickers write into
' it, and GetLocation re-parses it on every command, check and save. Because IsDirectorySelection
' is fixed at construction, it decides every branch between directory and file handling.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles
    Public Class PanelCustomLocation
        Inherits PanelBase

        Private Sub New(location As ILocation, isDirectorySelection As Boolean, dialogOptions As FileDialogOptions)
            MyBase.New(ValmeZo.Language.Literals.Location)
            Me.InitializeComponent()
            Me.FileDialogOptions = dialogOptions
            Me._IsDirectorySelection = isDirectorySelection
            Me.Localizator = location?.Localizator
            ' Falls back to the dialog options only when the incoming location gave no text and
            ' both a default name and an initial directory exist. A directory is built as a
            ' subfolder of the initial directory, and a file as the name plus the default
            ' extension inside it.
            If Me.Localizator.IsNullOrEmpty AndAlso Not dialogOptions.DefaultFileName.IsNullOrEmpty AndAlso dialogOptions.InitialDirectory IsNot Nothing Then
                If isDirectorySelection Then Me.Localizator = dialogOptions.InitialDirectory.CombineDirectory(dialogOptions.DefaultFileName).FullName _
                Else Me.Localizator = ValmeZo.ExtensionesDeDirectoryInfo.Combine(dialogOptions.InitialDirectory, dialogOptions.DefaultFileName, dialogOptions.DefaultExtension.Value).FullName
            End If
            ' Set last so the binding wrapper sees the Localizator value computed above.
            Me.DataContext = New Clon(Me)

            ' Fixed width of 450 with height held at MinHeight; the next line also stops vertical
            ' resizing.
            Me.StartSize = New Size(450, Me.MinHeight)

            Me.IsHeightSizable = False
            Me.AcceptIconVisible = False
        End Sub


        ''' <summary>
        ''' Holds the caller's options object; ValidFileDialogOptions writes the default name and
        ''' initial directory back into this same instance on each file pick.
        ''' </summary>
        Private ReadOnly FileDialogOptions As FileDialogOptions
        ''' <summary>
        ''' The raw location text the panel edits; it is parsed on demand and never stored as a
        ''' location object.
        ''' </summary>
        Public Shadows Property Localizator As String
        Private _IsDirectorySelection As Boolean
        Public ReadOnly Property IsDirectorySelection As Boolean
            Get
                Return _IsDirectorySelection
            End Get
        End Property

        Private ReadOnly _ChangeLocationCommand As New Comando(AddressOf Me.ChangeLocation)

        Public ReadOnly Property ChangeLocationCommand As Comando
            Get
                Return Me._ChangeLocationCommand
            End Get
        End Property

        ''' <summary>
        ''' The lambda calls GetLocation when the command runs, so the picker starts from the text
        ''' current at that moment.
        ''' </summary>
        Private ReadOnly _SelectDiskLocationCommand As Comando = New Comando(Sub() Me.SelectDiskLocation(Me.GetLocation()))
        Public ReadOnly Property SelectDiskLocationCommand As Comando
            Get
                Return Me._SelectDiskLocationCommand
            End Get
        End Property

        Private ReadOnly _SelectDocumentsServerLocationCommand As Comando = New Comando(Sub() Me.SelectDocumentsServerLocation(Me.GetLocation()))
        Public ReadOnly Property SelectDocumentsServerLocationCommand As Comando
            Get
                Return Me._SelectDocumentsServerLocationCommand
            End Get
        End Property

        ''' <summary>
        ''' Picks the server dialog only for a parsed location that is not local and has a document
        ''' server. Text that does not parse, or any local location, opens the disk dialog instead.
        ''' </summary>
        Private Sub ChangeLocation()
            Dim location As ILocation = Me.GetLocation()
            If location Is Nothing OrElse location.IsLocal OrElse location.FindDocumentServer Is Nothing Then
                Me.SelectDiskLocation(location)
            Else
                Me.SelectDocumentsServerLocation(location)
            End If
        End Sub


        ''' <summary>
        ''' DirectCast on a Nothing location yields Nothing, so the pickers below also run with no
        ''' default.
        ''' </summary>
        Private Sub SelectDiskLocation(location As ILocation)
            If Me.IsDirectorySelection Then
                Me.SelectLocalDirectoryLocation(DirectCast(location, IDirectoryLocation))
            Else
                Me.SelectLocalFileLocation(DirectCast(location, FileLocation))
            End If
        End Sub

        Private Sub SelectDocumentsServerLocation(location As ILocation)
            If Me.IsDirectorySelection Then
                Me.SelectDocumentServerDirectoryLocation(DirectCast(location, IDirectoryLocation))
            Else
                Me.SelectDocumentServerFileLocation(DirectCast(location, FileLocation))
            End If
        End Sub

        Private Sub SelectLocalDirectoryLocation(defaultLocation As IDirectoryLocation)
            Dim options As New SelectFolderDialogOptions With {
                .InitialDirectory = defaultLocation?.Localizator.TryToDirectoryInfo,
                .CallingWindow = Window.GetWindow(Me)
            }
            Dim result As IO.DirectoryInfo = SelectFolderDialog.SelectFolder(options)
            ' A cancelled dialog returns Nothing and leaves the typed text unchanged.
            If result IsNot Nothing Then Me.Localizator = result.FullName
        End Sub

        Private Sub SelectLocalFileLocation(defaultLocation As FileLocation)
            Dim opt As FileDialogOptions = ValidFileDialogOptions(defaultLocation)
            Dim result As IO.FileInfo = Nothing
            ' The runtime type of the options chooses the dialog: save options open a save dialog,
            ' and anything else is cast to open options.
            If TypeOf opt Is SaveFileDialogOptions Then _
                result = SaveFileDialog.SelectFile(DirectCast(opt, SaveFileDialogOptions)) _
                Else result = OpenFileDialog.SelectFile(DirectCast(opt, OpenFileDialogOptions))
            If result IsNot Nothing Then Me.Localizator = result.FullName
        End Sub

        Private Sub SelectDocumentServerDirectoryLocation(defaultLocation As IDirectoryLocation)
            ' Unlike the other pickers, this assigns the result directly, so a Nothing result from
            ' the server picker sets Localizator to Nothing.
            Me.Localizator = PanelSelectServerLocation.SelectDirectory(defaultLocation, FileExtensions.Directory)?.Localizator
        End Sub

        Private Function ValidFileDialogOptions(file As FileLocation) As FileDialogOptions
            Dim options As FileDialogOptions = Me.FileDialogOptions
            ' Without caller options, a plain open dialog is assumed.
            If options Is Nothing Then options = New OpenFileDialogOptions
            If file IsNot Nothing Then
                options.DefaultFileName = file.FileName
                ' Uses the file's parent directory when it converts to a DirectoryInfo, and
                ' otherwise keeps the initial directory already in the options.
                options.InitialDirectory = (file.ParentDirectory()?.Localizator.TryToDirectoryInfo).IfIsNull(Of IO.DirectoryInfo)(options.InitialDirectory)
            End If
            Return options
        End Function

        Private Sub SelectDocumentServerFileLocation(defaultLocation As FileLocation)
            Dim opt As FileDialogOptions = Me.ValidFileDialogOptions(defaultLocation)
            Dim result As FileLocation = Nothing
            ' Only the first configured extension is passed to the server dialogs, and Nothing is
            ' passed when no extension list exists.
            If TypeOf opt Is SaveFileDialogOptions Then _
                result = PanelSelectServerLocation.SaveDialog(defaultLocation, opt.DefaultFileName, opt.Extensions?.FirstOrDefault, True) _
                Else result = PanelSelectServerLocation.OpenDialog(defaultLocation, opt.DefaultFileName, opt.Extensions?.FirstOrDefault, True)
            If result IsNot Nothing Then Me.Localizator = result.Localizator
        End Sub


        Private ReadOnly _VerificarCommand As Comando = New Comando(AddressOf Me.Verificar)
        Public ReadOnly Property VerificarCommand As Comando
            Get
                Return Me._VerificarCommand
            End Get
        End Property

        Private Sub Verificar()
            Dim myLoc As ILocation = GetLocation()
            ' Text that does not parse for the current mode is reported before any existence check
            ' is tried.
            If myLoc Is Nothing Then UserInteraction.Box(ValmeZo.Language.Literals.YouMustSpecifyAValidLocation) : Return
            Dim info As String = Nothing
            Dim err As String = Nothing
            If Me.IsDirectorySelection Then
                info = ValmeZo.Language.Literals.TheSpecifiedDirectoryDoesExists
                err = ValmeZo.Language.Literals.TheFolderDoesNotExistsOrIsNotAccessible
            Else
                info = ValmeZo.Language.Literals.TheSpecifiedFileDoesExists
                err = ValmeZo.Language.Literals.TheFileDoesNotExistsOrItIsNotAccessible
            End If
            ' An exception from Exists is shown together with the "not found or not accessible"
            ' message instead of escaping the command.
            Try
                Dim msg As String = Nothing
                If myLoc.Exists Then
                    msg = info
                Else
                    msg = err
                End If
                UserInteraction.Box(msg)
            Catch ex As Exception
                UserInteraction.Box(err, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Parses the text as a directory or a file location according to the mode; a result of
        ''' Nothing means the text is not a valid location.
        ''' </summary>
        Private Function GetLocation() As ILocation
            Dim myLoc As ILocation
            If Me.IsDirectorySelection Then
                myLoc = Me.Localizator.TryToDirectoryLocation
            Else
                myLoc = Me.Localizator.TryToFileLocation
            End If
            Return myLoc
        End Function

        Public Overloads Overrides Function GuardarCambios() As Boolean
            ' Refuses to close with a save while the text does not parse, which is why
            ' ShowInternal can rely on GetLocation after a confirmed window.
            If Me.GetLocation() Is Nothing Then UserInteraction.Box(ValmeZo.Language.Literals.YouMustSpecifyAValidLocation) : Return False
            Return True
        End Function

        Public Shared Function ShowFile(defaultValue As FileLocation, dialogOptions As FileDialogOptions) As FileLocation
            Return DirectCast(ShowInternal(defaultValue, False, dialogOptions), FileLocation)
        End Function

        Public Shared Function ShowDirectory(defaultValue As IDirectoryLocation) As IDirectoryLocation
            ' Directory selection passes no file dialog options.
            Return DirectCast(ShowInternal(defaultValue, True, Nothing), IDirectoryLocation)
        End Function

        Private Shared Function ShowInternal(defaultValue As ILocation, isDirectorySelection As Boolean, dialogOptions As FileDialogOptions) As ILocation
            Dim pnl As New PanelCustomLocation(defaultValue, isDirectorySelection, dialogOptions)
            ' When the window is confirmed, the freshly parsed text is returned; when it is
            ' cancelled, the original default comes back unchanged.
            If VentanaBase.MostrarVentana(pnl) Then Return pnl.GetLocation Else Return defaultValue
        End Function

    End Class
End Namespace
