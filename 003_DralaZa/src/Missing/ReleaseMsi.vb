' Builds the MSI installer of a release and records the release in the deploy database.
' CreateMsiAction writes a WiX source from the release action and the files of its combine
' directory. It then compiles that source with candle into a .wixobj and links it with light into
' the MSI; all three files share the project build directory and the setup name.
' SquirrelUpdateDeploydatabase adds one Deployments row per release. It reads the RELEASES path
' from the SquirrelReleasifyAction it is given, so the row's history file is filled only if that
' step has already written RELEASES.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Makes the MSI of the release with the WiX tools of the deploy environment (WixCandle, WixLight):
''' a .wxs written from the release (product, version, company, upgrade code, machine-wide or per
''' user, the files of the combine directory, registry keys, document extensions, EULA and images)
''' next to MsiFile in the project build directory.
''' </summary>
Public Class CreateMsiAction
    Inherits ReleaseToolAction

    ''' <summary>
    ''' Every element is created in this namespace, the one WiX v3 source files use.
    ''' </summary>
    Private Shared ReadOnly Wix As XNamespace = "http://schemas.microsoft.com/wix/2006/wi"
    Private ReadOnly Action As ReleaseProjectAction

    Public Sub New(action As ReleaseProjectAction)
        Me.Action = action
    End Sub

    Public ReadOnly Property MsiFile As FileInfo
        Get
            ' The MSI takes SetupName in the project build directory, and the .wxs and .wixobj
            ' derive from it by changing the extension. For example, Setup.msi gives Setup.wxs and
            ' Setup.wixobj.
            Return New FileInfo(Path.Combine(Action.ProjectBuildDirectory.FullName, Action.SetupName))
        End Get
    End Property

    Private ReadOnly Property WxsFile As FileInfo
        Get
            Return New FileInfo(Path.ChangeExtension(MsiFile.FullName, ".wxs"))
        End Get
    End Property

    Private ReadOnly Property WixObjFile As FileInfo
        Get
            Return New FileInfo(Path.ChangeExtension(MsiFile.FullName, ".wixobj"))
        End Get
    End Property

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' The company becomes the Manufacturer attribute of the product, so the step fails here
        ' before any file is touched.
        If String.IsNullOrWhiteSpace(Action.Project.Company) Then Throw New SydadexException(Language.Literals.TheManofacturerOfTheMsiCompanyBetweenParenthesesHasNotBeenInformed)
        MsiFile.Directory.Create()
        ' Old outputs are deleted first, so the Exists checks after each tool show that this run
        ' made them rather than an earlier one.
        WixObjFile.Delete()
        MsiFile.Delete()
        WixSource.Save(WxsFile.FullName)
        ' candle compiles for the same architecture that the Package element declares.
        RunTool(DeployEnvironment.WixCandle, engine, "-nologo", "-arch", If(Action.Architecture32, "x86", "x64"), "-out", WixObjFile.FullName, WxsFile.FullName)
        If Not WixObjFile.Exists Then Throw New SydadexException(Language.Literals.TheWixobjFileHasNotBeenGenerated)
        ' light links in WixUIExtension for the WixUI_Minimal dialogs, and the -sice switches skip
        ' the listed ICE validations.
        RunTool(DeployEnvironment.WixLight, engine, "-nologo", "-ext", "WixUIExtension", "-sice:ICE38", "-sice:ICE64", "-sice:ICE91", "-out", MsiFile.FullName, WixObjFile.FullName)
        If Not MsiFile.Exists Then Throw New SydadexException(Language.Literals.TheMsiFileHasNotBeenGenerated)
    End Sub

    ''' <summary>The WiX source of the installer.</summary>
    Public Function WixSource() As XDocument
        Dim project = Action.Project
        Dim perMachine = Action.MachineWideMsi
        ' With Id "*", WiX makes a new product code each build. Together with a fixed UpgradeCode
        ' and MajorUpgrade, a newer version replaces the installed one, and a lower version is
        ' refused with the message given.
        Dim product = New XElement(Wix + "Product",
            New XAttribute("Id", "*"), New XAttribute("Name", Action.FullDescription), New XAttribute("Language", "1033"),
            New XAttribute("Version", Action.Version.Version3), New XAttribute("Manufacturer", project.Company),
            New XAttribute("UpgradeCode", Action.UpgradeCode),
            New XElement(Wix + "Package", New XAttribute("InstallerVersion", "500"), New XAttribute("Compressed", "yes"),
                         New XAttribute("InstallScope", If(perMachine, "perMachine", "perUser")),
                         New XAttribute("Platform", If(Action.Architecture32, "x86", "x64"))),
            New XElement(Wix + "MajorUpgrade", New XAttribute("DowngradeErrorMessage", "A newer version of [ProductName] is already installed.")),
            New XElement(Wix + "MediaTemplate", New XAttribute("EmbedCab", "yes")))

        ' Folders and files of the combine directory, one component per file.
        Dim components As New List(Of String)
        Dim mainExe As XElement = Nothing
        ' Named after the release. The files, the subfolders and the registry components all go
        ' into this folder.
        Dim installFolder = New XElement(Wix + "Directory", New XAttribute("Id", "INSTALLFOLDER"), New XAttribute("Name", Action.Name))
        AddFiles(Action.CombineDirectory, installFolder, components, mainExe)
        ' A per-machine install goes under Program Files, the 32-bit one for x86. A per-user
        ' install goes under the local application data folder.
        Dim root = If(perMachine, If(Action.Architecture32, "ProgramFilesFolder", "ProgramFiles64Folder"), "LocalAppDataFolder")
        product.Add(New XElement(Wix + "Directory", New XAttribute("Id", "TARGETDIR"), New XAttribute("Name", "SourceDir"),
                                 New XElement(Wix + "Directory", New XAttribute("Id", root), installFolder)))

        ' Registry values, one component each (the value is its key path).
        For Each key In Action.Keys.EmptyIfNull
            ' The id counts every component added so far, files included, so no two registry
            ' components share an id. After 4 files, the first key is reg4.
            Dim id = "reg" & components.Count
            installFolder.Add(New XElement(Wix + "Component", New XAttribute("Id", id), New XAttribute("Guid", "*"),
                New XElement(Wix + "RegistryValue", New XAttribute("Root", key.Root), New XAttribute("Key", key.Key),
                             New XAttribute("Name", If(key.Name, "")), New XAttribute("Value", If(key.Value, "")),
                             New XAttribute("Type", "string"), New XAttribute("KeyPath", "yes"))))
            ' Each id collected here becomes a ComponentRef of the Main feature.
            components.Add(id)
        Next

        ' Document extensions open with the program's executable.
        If mainExe IsNot Nothing Then
            For Each ext In Action.DocumentExtensions.EmptyIfNull
                ' The leading dot is dropped, so ".abc" and "abc" both give the Extension Id abc
                ' and the ProgId AssemblyName.abc.
                Dim extension = ext.Extension.TrimStart("."c)
                ' The ProgId goes into the component that holds the executable. Its open verb runs
                ' that file with the document path, in quotes, as the argument.
                mainExe.Parent.Add(New XElement(Wix + "ProgId", New XAttribute("Id", $"{Action.AssemblyName}.{extension}"),
                    New XAttribute("Description", If(ext.Description, extension)),
                    New XElement(Wix + "Extension", New XAttribute("Id", extension),
                        New XElement(Wix + "Verb", New XAttribute("Id", "open"), New XAttribute("TargetFile", mainExe.Attribute("Id").Value),
                                     New XAttribute("Argument", """%1""")))))
            Next
        End If

        ' XElement enumerates the Select when it is constructed, so the feature lists exactly the
        ' file and registry components collected above.
        product.Add(New XElement(Wix + "Feature", New XAttribute("Id", "Main"), New XAttribute("Level", "1"),
                                 components.Select(Function(c) New XElement(Wix + "ComponentRef", New XAttribute("Id", c)))))

        ' Installer dialogs: the EULA of the company and the images of the release.
        product.Add(New XElement(Wix + "UIRef", New XAttribute("Id", "WixUI_Minimal")))
        ' Each variable is written only when its file is set; otherwise WiX keeps its own default
        ' for that dialog asset.
        AddVariable(product, "WixUILicenseRtf", Action.Config.EULA)
        AddVariable(product, "WixUIBannerBmp", Action.WixBannerImage)
        AddVariable(product, "WixUIDialogBmp", Action.WixDialogImage)
        Return New XDocument(New XElement(Wix + "Wix", product))
    End Function

    Private Sub AddFiles(directory As DirectoryInfo, element As XElement, components As List(Of String), ByRef mainExe As XElement)
        ' Files come in name order before subfolders, so the ids follow the folder contents. The
        ' nth component gets Component id c<n> and File id f<n>, for example c3 and f3.
        For Each file In directory.GetFiles.OrderBy(Function(f) f.Name)
            Dim id = "c" & components.Count
            Dim fileElement = New XElement(Wix + "File", New XAttribute("Id", "f" & components.Count), New XAttribute("Source", file.FullName), New XAttribute("KeyPath", "yes"))
            element.Add(New XElement(Wix + "Component", New XAttribute("Id", id), New XAttribute("Guid", "*"), fileElement))
            components.Add(id)
            ' Only a file directly in INSTALLFOLDER whose name matches AssemblyName.exe under
            ' EsEquivalente becomes the target of the document extensions.
            If element.Attribute("Id").Value = "INSTALLFOLDER" AndAlso file.Name.EsEquivalente(Action.AssemblyName & ".exe") Then mainExe = fileElement
        Next
        For Each subDirectory In directory.GetDirectories.OrderBy(Function(d) d.Name)
            ' The id joins the component count with the parent's current number of children. With
            ' 5 components and 7 children, the id is d5_7, and the child count still differs for a
            ' sibling folder that added no files.
            Dim child = New XElement(Wix + "Directory", New XAttribute("Id", "d" & components.Count & "_" & element.Elements.Count), New XAttribute("Name", subDirectory.Name))
            element.Add(child)
            AddFiles(subDirectory, child, components, mainExe)
        Next
    End Sub

    Private Shared Sub AddVariable(product As XElement, name As String, file As FileInfo)
        If file IsNot Nothing Then product.Add(New XElement(Wix + "WixVariable", New XAttribute("Id", name), New XAttribute("Value", file.FullName)))
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"MSI {MsiFile.Name}"
        End Get
    End Property
End Class

''' <summary>
''' Records the release in the deploy database of the company configuration (Deployments: name,
''' version, S3 updates folder, the RELEASES file of releasify when it was made, start and end of
''' the release). Without a deploy database nothing is recorded.
''' </summary>
Public Class SquirrelUpdateDeploydatabase
    Inherits DeployAction

    Private ReadOnly Action As ReleaseProjectAction
    Private ReadOnly Releasify As SquirrelReleasifyAction

    Public Sub New(action As ReleaseProjectAction, releasify As SquirrelReleasifyAction)
        Me.Action = action
        Me.Releasify = releasify
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' When no deploy database is configured, the step returns without recording anything.
        Dim ds = Action.Config.DeployDatabase
        If ds Is Nothing Then Return
        Dim db As New DeployDatabase(ds)
        ' The next id is one above the highest stored id. Ids 3 and 7 give 8, and an empty table
        ' gives 0 + 1 = 1.
        Dim lastId = db.GetEntities(Of DeploymentsRow).Select(Function(r) r.DeploymentId).DefaultIfEmpty(0).Max
        ' The history file is stored only when releasify has written RELEASES, and the end date is
        ' the moment of recording.
        Dim row As New DeploymentsRow With {
            .DeploymentId = lastId + 1,
            .Name = Action.Name,
            .Version = Action.Version.ToString,
            .AmazonDirectory = Action.UpdatesAmazonLocation.AbsoluteUri.ToString,
            .HistoryFile = If(Releasify.ReleasesFile.Exists, Releasify.ReleasesFile.FullName, Nothing),
            .StartDate = Action.StartTime,
            .EndDate = Date.Now}
        db.AddEntity(row)
        db.AcceptChanges()
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            ' The ?. lets the description be built before a version is set.
            Return $"Deploy database: {Action.Name} {Action.Version?.DisplayString}"
        End Get
    End Property
End Class
