' Gathers facts about the machine, the running process and the signed-in user behind shared
' read-only properties of a class that can't be created directly. Most properties read the
' runtime, the process or the keyboard afresh on every call. DeviceGuid is resolved once from a
' signed device file and kept in a shared field, and CurrentWindowsUser is built by a factory
' handed to a Memorizer. Several values build on others: IsWindows and IsUnix on OsPlatform,
' ArchitectureId on RunningProcessorArchitecture, MachineArchitectureId on MachineId plus
' ArchitectureId, and UserDeviceCode on DeviceGuid plus UserName. The file also holds a fixed
' extension-to-MIME lookup and a factory for JSON serializer options.
Imports System.IO
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Diagnostics
Imports Sydadex.Sql

''' <summary>
''' MustInherit rules out New Device, and every member shown is Shared, so callers read them as
''' Device.Name and no instance state exists.
''' </summary>
Public MustInherit Class Device
    Implements Sydadex.Sql.IStatic
    ''' <summary>
    ''' Cache behind DeviceGuid, where Nothing means not yet resolved. Once it holds a Guid or the
    ''' fallback text it is never reset, so the device file is only consulted while this field is
    ''' still Nothing.
    ''' </summary>
    Private Shared _DeviceGuid As String
    ''' <summary>
    ''' Resolves the device identity lazily. It locates the device file, creates and saves a new one
    ''' when none exists, and otherwise accepts only a file that passes IsSqlSigned. Any path that
    ''' yields no DeviceFile or no Guid ends in the text "Not valid.", which is then cached exactly
    ''' like a real Guid and flows into UserDeviceCode.
    ''' </summary>
    Public Shared ReadOnly Property DeviceGuid As String
        Get
            ' Only the first access does file work. Every later call skips straight to the return
            ' of the cached string.
            If _DeviceGuid Is Nothing Then
                Dim f = DeviceFile.File
                ' Left unassigned when the file exists but fails IsSqlSigned, because no branch
                ' covers that case. VB initializes locals to Nothing, so that case reaches the
                ' fallback just like a missing path.
                Dim MyDeviceFile As DeviceFile
                ' DeviceFile.File can return Nothing. That branch neither creates nor reads
                ' anything and ends in the fallback text.
                If f Is Nothing Then
                    MyDeviceFile = Nothing
                ElseIf Not f.Exists Then
                    ' A missing file is replaced by a fresh DeviceFile that is saved before its
                    ' Guid is read below. The Guid cached for this process is therefore the one
                    ' just written.
                    MyDeviceFile = New DeviceFile
                    ' Save runs inside the property getter, so the first read of DeviceGuid can
                    ' write to disk. Any exception from Save escapes the getter and leaves
                    ' _DeviceGuid still Nothing, so the next read tries again.
                    MyDeviceFile.Save()
                ElseIf f.IsSqlSigned Then
                    ' Only files that pass IsSqlSigned are deserialized. If TrySydadexDeserialize
                    ' gives back Nothing, the result is the same as for an unsigned file.
                    MyDeviceFile = f.TrySydadexDeserialize(Of DeviceFile)
                End If
                ' The null-conditional gives Nothing when MyDeviceFile is Nothing. NullIfEmpty
                ' then IfIsNull turn a missing or blank Guid into "Not valid." An unsigned file, a
                ' failed deserialize, a Nothing path and a blank Guid therefore all end in the
                ' same cached text.
                _DeviceGuid = (MyDeviceFile?.Guid).NullIfEmpty.IfIsNull("Not valid.")
            End If
            Return _DeviceGuid
        End Get
    End Property
    ''' <summary>
    ''' Reports the bitness of the running process, not of the machine. IntPtr is 8 bytes in a
    ''' 64-bit process and 4 in a 32-bit one, so a 32-bit process on a 64-bit OS reports x32.
    ''' </summary>
    Public Shared ReadOnly Property RunningProcessorArchitecture As Architectures
        Get
            ' Marshal.SizeOf on IntPtr gives the native pointer size of this process.
            If Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) = 8 Then
                Return Architectures.x64
            Else
                Return Architectures.x32
            End If
        End Get
    End Property
    ''' <summary>
    ''' True for Ctrl held alone. Ctrl+Shift, Ctrl+Alt and Ctrl+Shift+Alt give False. Esc is not
    ''' checked, so Ctrl+Esc still counts as only Ctrl.
    ''' </summary>
    Public Shared ReadOnly Property IsOnlyControlKeyDown As Boolean
        Get
            ' Built from the three single-key properties, so each of them reads Keyboard
            ' separately. When Keyboard is Nothing, the first test is False and the result is
            ' False.
            Return IsControlKeyDown AndAlso Not IsShiftKeyDown AndAlso Not IsAltKeyDown
        End Get
    End Property
    ''' <summary>
    ''' Keyboard can be Nothing. AndAlso short-circuits, so the property returns False instead of
    ''' dereferencing it. The Shift, Esc and Alt properties use the same guard.
    ''' </summary>
    Public Shared ReadOnly Property IsControlKeyDown As Boolean
        Get
            Return Keyboard IsNot Nothing AndAlso Keyboard.Control
        End Get
    End Property
    Public Shared ReadOnly Property IsShiftKeyDown As Boolean
        Get
            Return Keyboard IsNot Nothing AndAlso Keyboard.Shift
        End Get
    End Property
    ''' <summary>
    ''' Same Nothing guard as the other key properties. No combination rule applies here, so Esc
    ''' reports True whatever modifiers are held.
    ''' </summary>
    Public Shared ReadOnly Property IsEscKeyDown As Boolean
        Get
            Return Keyboard IsNot Nothing AndAlso Keyboard.Esc
        End Get
    End Property
    ''' <summary>
    ''' Unlike IsOnlyControlKeyDown, Alt is not excluded, so Ctrl+Shift+Alt also returns True.
    ''' </summary>
    Public Shared ReadOnly Property IsControlShiftKeyDown As Boolean
        Get
            Return IsShiftKeyDown AndAlso IsControlKeyDown
        End Get
    End Property
    Public Shared ReadOnly Property IsAltKeyDown As Boolean
        Get
            Return Keyboard IsNot Nothing AndAlso Keyboard.Alt
        End Get
    End Property
    ''' <summary>
    ''' Read fresh from the runtime on each call and not cached.
    ''' </summary>
    Public Shared ReadOnly Property ComputerName As String
        Get
            Return System.Environment.MachineName
        End Get
    End Property
    ''' <summary>
    ''' Comes from CurrentDomain.WindowsUserName. GetWindowsUser stores the same value as Username,
    ''' and UserDeviceCode hashes it together with DeviceGuid.
    ''' </summary>
    Public Shared ReadOnly Property UserName As String
        Get
            Return CurrentDomain.WindowsUserName
        End Get
    End Property
    ''' <summary>
    ''' Holds the user that GetWindowsUser builds. GetOrAdd receives the method as a factory rather
    ''' than a ready value, so GetWindowsUser runs only when the Memorizer calls it.
    ''' </summary>
    Private Shared _CurrentWindowsUser As New Memorizer(Of AuthenticatedUser)
    Public Shared ReadOnly Property CurrentWindowsUser As AuthenticatedUser
        Get
            ' Off Windows this returns Nothing before the Memorizer is touched, so no Active
            ' Directory lookup is attempted there. Callers must handle Nothing.
            If Not IsWindows Then Return Nothing
            Return _CurrentWindowsUser.GetOrAdd(AddressOf GetWindowsUser)
        End Get
    End Property
    ''' <summary>
    ''' Builds an AuthenticatedUser in Windows authentication mode. Its Groups come from the current
    ''' user's root group via GruposDe for that user name. The work runs in a lambda passed to
    ''' SessionInformation.Add, and the lambda writes its result into the captured MyUser.
    ''' </summary>
    Private Shared Function GetWindowsUser() As AuthenticatedUser
        Dim MyUser As AuthenticatedUser = Nothing
        ' The lambda is the only place MyUser is set, so the result depends on Add running it
        ' before Add returns.
        SessionInformation.Add("Getting windows user",
                               Sub()
                                   Dim User = CurrentDomain.WindowsUserName
                                   ' The root group is looked up first; GruposDe is then called on
                                   ' it with the same name that goes into Username.
                                   Dim userRoot = ActiveDirectory.CurrentUserRootGroup
                                   ' ToList materializes the groups into a list at this point, so
                                   ' later reads of Groups don't re-run the GruposDe query.
                                   MyUser = New AuthenticatedUser With {.Username = User, .Mode = SydadexAuthenticationMode.Windows,
                                   .Groups = userRoot.GruposDe(User).ToList}
                               End Sub)
        ' This is non-Nothing only if the lambda ran to completion before Add returned. If the
        ' lambda is not run, or it throws and Add does not pass the exception on, Nothing is
        ' returned.
        Return MyUser
    End Function
    Public Shared ReadOnly Property MachineId As Integer
        Get
            Return CurrentDomain.MachineId
        End Get
    End Property
    ''' <summary>
    ''' Gives 64 for a 64-bit process and 32 otherwise, following RunningProcessorArchitecture
    ''' rather than the machine.
    ''' </summary>
    Public Shared ReadOnly Property ArchitectureId As Integer
        Get
            Return If(RunningProcessorArchitecture = ValmeZo.Architectures.x64, 64, 32)
        End Get
    End Property
    ''' <summary>
    ''' Adds the two numbers rather than keeping them as a pair. MachineId 1000 gives 1064 in a
    ''' 64-bit process and 1032 in a 32-bit one. With VB's default overflow checking, a MachineId
    ''' within 64 of Integer.MaxValue raises OverflowException.
    ''' </summary>
    Public Shared ReadOnly Property MachineArchitectureId As Integer
        Get
            Return MachineId + ArchitectureId
        End Get
    End Property
    ''' <summary>
    ''' Hashes DeviceGuid and UserName joined with no separator, so the code changes when either the
    ''' device or the user changes. Every device whose DeviceGuid fell back to "Not valid." yields
    ''' one shared code per user name.
    ''' </summary>
    Public Shared ReadOnly Property UserDeviceCode As Integer
        Get
            ' The first read of UserDeviceCode also triggers the DeviceGuid resolution, including
            ' possible file creation.
            Return (DeviceGuid & UserName).Md5Integer
        End Get
    End Property
    ''' <summary>
    ''' Computed on each call from the local time zone through the IanaCode extension on
    ''' TimeZoneInfo.
    ''' </summary>
    Public Shared ReadOnly Property IanaCode As String
        Get
            Return System.TimeZoneInfo.Local.IanaCode()
        End Get
    End Property
    ''' <summary>
    ''' The null-conditional returns Nothing instead of throwing when OperatingSystem is Nothing.
    ''' </summary>
    Public Shared ReadOnly Property OSFullName As String
        Get
            Return OperatingSystem?.FullName
        End Get
    End Property
    ''' <summary>
    ''' Gives the version of the runtime the process is running on, not the operating system
    ''' version.
    ''' </summary>
    Public Shared ReadOnly Property NetCoreVersion As Version
        Get
            Return Environment.Version
        End Get
    End Property
    Public Shared ReadOnly Property FrameworkDescription As String
        Get
            Return Runtime.InteropServices.RuntimeInformation.FrameworkDescription
        End Get
    End Property
    ''' <summary>
    ''' Checks run in the order OSX, Windows, Linux, and the first match wins. Any other platform,
    ''' such as FreeBSD, maps to Unknown and is then neither IsWindows nor IsUnix.
    ''' </summary>
    Public Shared ReadOnly Property OsPlatform As OsPlatforms
        Get
            If Runtime.InteropServices.RuntimeInformation.IsOSPlatform(Runtime.InteropServices.OSPlatform.OSX) Then
                Return OsPlatforms.OSX
            ElseIf Runtime.InteropServices.RuntimeInformation.IsOSPlatform(Runtime.InteropServices.OSPlatform.Windows) Then
                Return OsPlatforms.Windows
            ElseIf Runtime.InteropServices.RuntimeInformation.IsOSPlatform(Runtime.InteropServices.OSPlatform.Linux) Then
                Return OsPlatforms.Linux
            Else
                Return OsPlatforms.Unknown
            End If
        End Get
    End Property
    ''' <summary>
    ''' CurrentWindowsUser depends on this test, so on any non-Windows platform it yields Nothing.
    ''' </summary>
    Public Shared ReadOnly Property IsWindows As Boolean
        Get
            Return OsPlatform = ValmeZo.OsPlatforms.Windows
        End Get
    End Property
    ''' <summary>
    ''' Only OSX and Linux count as Unix here. Unknown platforms give False from both this and
    ''' IsWindows.
    ''' </summary>
    Public Shared ReadOnly Property IsUnix As Boolean
        Get
            Return OsPlatform.IsIn(ValmeZo.OsPlatforms.OSX, ValmeZo.OsPlatforms.Linux)
        End Get
    End Property
    ''' <summary>
    ''' Returned by GetMimeType for any extension the table does not list.
    ''' </summary>
    Private Const DefaultMime As String = "application/unknown"
    ''' <summary>
    ''' Maps a file extension to a MIME type through a fixed Select Case table. The argument must
    ''' include the leading dot, so "png" without it falls through to DefaultMime. Comparison
    ''' follows the project's Option Compare setting. Under the default binary mode case must match
    ''' exactly, so ".PNG" gives DefaultMime while ".IVF" matches only in upper case. A Nothing
    ''' extension compares equal to an empty string in VB, so it also returns DefaultMime.
    ''' </summary>
    Public Shared Function GetMimeType(extension As String) As String
        Select Case extension
            ' Cases are tested top to bottom and the first exact match returns. The entries run
            ' roughly alphabetically, but order has no effect because no extension appears twice.
            Case ".323"
                Return "text/h323"
            Case ".3g2"
                Return "video/3gpp2"
            Case ".3gp2"
                Return "video/3gpp2"
            Case ".3gp"
                Return "video/3gpp"
            Case ".3gpp"
                Return "video/3gpp"
            Case ".aac"
                Return "audio/aac"
            ' Extensions without a more specific type return the generic application/octet-stream
            ' rather than DefaultMime. Callers can therefore tell "listed but opaque" apart from
            ' "not listed".
            Case ".aaf"
                Return "application/octet-stream"
            Case ".aca"
                Return "application/octet-stream"
            Case ".accdb"
                Return "application/msaccess"
            Case ".accde"
                Return "application/msaccess"
            Case ".accdt"
                Return "application/msaccess"
            Case ".acx"
                Return "application/internet-property-stream"
            Case ".adt"
                Return "audio/vnd.dlna.adts"
            Case ".adts"
                Return "audio/vnd.dlna.adts"
            Case ".afm"
                Return "application/octet-stream"
            Case ".ai"
                Return "application/postscript"
            ' Related spellings are separate cases and need not agree. For example, ".aif" gives
            ' audio/x-aiff while ".aiff" gives audio/aiff.
            Case ".aif"
                Return "audio/x-aiff"
            Case ".aifc"
                Return "audio/aiff"
            Case ".aiff"
                Return "audio/aiff"
            Case ".appcache"
                Return "text/cache-manifest"
            Case ".application"
                Return "application/x-ms-application"
            Case ".art"
                Return "image/x-jg"
            Case ".asd"
                Return "application/octet-stream"
            Case ".asf"
                Return "video/x-ms-asf"
            Case ".asi"
                Return "application/octet-stream"
            Case ".asm"
                Return "text/plain"
            Case ".asr"
                Return "video/x-ms-asf"
            Case ".asx"
                Return "video/x-ms-asf"
            Case ".atom"
                Return "application/atom+xml"
            Case ".au"
                Return "audio/basic"
            Case ".avi"
                Return "video/x-msvideo"
            Case ".axs"
                Return "application/olescript"
            Case ".bas"
                Return "text/plain"
            Case ".bcpio"
                Return "application/x-bcpio"
            Case ".bin"
                Return "application/octet-stream"
            Case ".bmp"
                Return "image/bmp"
            Case ".c"
                Return "text/plain"
            Case ".cab"
                Return "application/vnd.ms-cab-compressed"
            Case ".calx"
                Return "application/vnd.ms-office.calx"
            Case ".cat"
                Return "application/vnd.ms-pki.seccat"
            Case ".cdf"
                Return "application/x-cdf"
            Case ".chm"
                Return "application/octet-stream"
            Case ".class"
                Return "application/x-java-applet"
            Case ".clp"
                Return "application/x-msclip"
            Case ".cmx"
                Return "image/x-cmx"
            Case ".cnf"
                Return "text/plain"
            Case ".cod"
                Return "image/cis-cod"
            Case ".cpio"
                Return "application/x-cpio"
            Case ".cpp"
                Return "text/plain"
            Case ".crd"
                Return "application/x-mscardfile"
            Case ".crl"
                Return "application/pkix-crl"
            Case ".crt"
                Return "application/x-x509-ca-cert"
            Case ".csh"
                Return "application/x-csh"
            Case ".css"
                Return "text/css"
            Case ".csv"
                Return "text/csv"
            Case ".cur"
                Return "application/octet-stream"
            Case ".dcr"
                Return "application/x-director"
            Case ".deploy"
                Return "application/octet-stream"
            Case ".der"
                Return "application/x-x509-ca-cert"
            Case ".dib"
                Return "image/bmp"
            Case ".dir"
                Return "application/x-director"
            Case ".disco"
                Return "text/xml"
            Case ".dlm"
                Return "text/dlm"
            Case ".doc"
                Return "application/msword"
            Case ".docm"
                Return "application/vnd.ms-word.document.macroEnabled.12"
            Case ".docx"
                Return "application/vnd.openxmlformats-officedocument.wordprocessingml.document"
            Case ".dot"
                Return "application/msword"
            Case ".dotm"
                Return "application/vnd.ms-word.template.macroEnabled.12"
            Case ".dotx"
                Return "application/vnd.openxmlformats-officedocument.wordprocessingml.template"
            Case ".dsp"
                Return "application/octet-stream"
            Case ".dtd"
                Return "text/xml"
            Case ".dvi"
                Return "application/x-dvi"
            Case ".dvr-ms"
                Return "video/x-ms-dvr"
            Case ".dwf"
                Return "drawing/x-dwf"
            Case ".dwp"
                Return "application/octet-stream"
            Case ".dxr"
                Return "application/x-director"
            Case ".eml"
                Return "message/rfc822"
            Case ".emz"
                Return "application/octet-stream"
            Case ".eot"
                Return "application/vnd.ms-fontobject"
            Case ".eps"
                Return "application/postscript"
            Case ".etx"
                Return "text/x-setext"
            Case ".evy"
                Return "application/envoy"
            Case ".exe"
                Return "application/vnd.microsoft.portable-executable"
            Case ".fdf"
                Return "application/vnd.fdf"
            Case ".fif"
                Return "application/fractals"
            Case ".fla"
                Return "application/octet-stream"
            Case ".flr"
                Return "x-world/x-vrml"
            Case ".flv"
                Return "video/x-flv"
            Case ".gif"
                Return "image/gif"
            Case ".gtar"
                Return "application/x-gtar"
            Case ".gz"
                Return "application/x-gzip"
            Case ".h"
                Return "text/plain"
            Case ".hdf"
                Return "application/x-hdf"
            Case ".hdml"
                Return "text/x-hdml"
            Case ".hhc"
                Return "application/x-oleobject"
            Case ".hhk"
                Return "application/octet-stream"
            Case ".hhp"
                Return "application/octet-stream"
            Case ".hlp"
                Return "application/winhlp"
            Case ".hqx"
                Return "application/mac-binhex40"
            Case ".hta"
                Return "application/hta"
            Case ".htc"
                Return "text/x-component"
            Case ".htm"
                Return "text/html"
            Case ".html"
                Return "text/html"
            Case ".htt"
                Return "text/webviewhtml"
            Case ".hxt"
                Return "text/html"
            Case ".ical"
                Return "text/calendar"
            Case ".icalendar"
                Return "text/calendar"
            Case ".ico"
                Return "image/x-icon"
            Case ".ics"
                Return "text/calendar"
            Case ".ief"
                Return "image/ief"
            Case ".ifb"
                Return "text/calendar"
            Case ".iii"
                Return "application/x-iphone"
            Case ".inf"
                Return "application/octet-stream"
            Case ".ins"
                Return "application/x-internet-signup"
            Case ".isp"
                Return "application/x-internet-signup"
            Case ".IVF"
                Return "video/x-ivf"
            Case ".jar"
                Return "application/java-archive"
            Case ".java"
                Return "application/octet-stream"
            Case ".jck"
                Return "application/liquidmotion"
            Case ".jcz"
                Return "application/liquidmotion"
            Case ".jfif"
                Return "image/pjpeg"
            Case ".jpb"
                Return "application/octet-stream"
            Case ".jpe"
                Return "image/jpeg"
            Case ".jpeg"
                Return "image/jpeg"
            Case ".jpg"
                Return "image/jpeg"
            Case ".js"
                Return "text/javascript"
            Case ".json"
                Return "application/json"
            Case ".jsx"
                Return "text/jscript"
            Case ".latex"
                Return "application/x-latex"
            Case ".lit"
                Return "application/x-ms-reader"
            Case ".lpk"
                Return "application/octet-stream"
            Case ".lsf"
                Return "video/x-la-asf"
            Case ".lsx"
                Return "video/x-la-asf"
            Case ".lzh"
                Return "application/octet-stream"
            Case ".m13"
                Return "application/x-msmediaview"
            Case ".m14"
                Return "application/x-msmediaview"
            Case ".m1v"
                Return "video/mpeg"
            Case ".m2ts"
                Return "video/vnd.dlna.mpeg-tts"
            Case ".m3u"
                Return "audio/x-mpegurl"
            Case ".m4a"
                Return "audio/mp4"
            Case ".m4v"
                Return "video/mp4"
            Case ".man"
                Return "application/x-troff-man"
            Case ".manifest"
                Return "application/x-ms-manifest"
            Case ".map"
                Return "text/plain"
            Case ".markdown"
                Return "text/markdown"
            Case ".md"
                Return "text/markdown"
            Case ".mdb"
                Return "application/x-msaccess"
            Case ".mdp"
                Return "application/octet-stream"
            Case ".me"
                Return "application/x-troff-me"
            Case ".mht"
                Return "message/rfc822"
            Case ".mhtml"
                Return "message/rfc822"
            Case ".mid"
                Return "audio/mid"
            Case ".midi"
                Return "audio/mid"
            Case ".mix"
                Return "application/octet-stream"
            Case ".mjs"
                Return "text/javascript"
            Case ".mmf"
                Return "application/x-smaf"
            Case ".mno"
                Return "text/xml"
            Case ".mny"
                Return "application/x-msmoney"
            Case ".mov"
                Return "video/quicktime"
            Case ".movie"
                Return "video/x-sgi-movie"
            Case ".mp2"
                Return "video/mpeg"
            Case ".mp3"
                Return "audio/mpeg"
            Case ".mp4"
                Return "video/mp4"
            Case ".mp4v"
                Return "video/mp4"
            Case ".mpa"
                Return "video/mpeg"
            Case ".mpe"
                Return "video/mpeg"
            Case ".mpeg"
                Return "video/mpeg"
            Case ".mpg"
                Return "video/mpeg"
            Case ".mpp"
                Return "application/vnd.ms-project"
            Case ".mpv2"
                Return "video/mpeg"
            Case ".ms"
                Return "application/x-troff-ms"
            Case ".msi"
                Return "application/octet-stream"
            Case ".mso"
                Return "application/octet-stream"
            Case ".mvb"
                Return "application/x-msmediaview"
            Case ".mvc"
                Return "application/x-miva-compiled"
            Case ".nc"
                Return "application/x-netcdf"
            Case ".nsc"
                Return "video/x-ms-asf"
            Case ".nws"
                Return "message/rfc822"
            Case ".ocx"
                Return "application/octet-stream"
            Case ".oda"
                Return "application/oda"
            Case ".odc"
                Return "text/x-ms-odc"
            Case ".ods"
                Return "application/oleobject"
            Case ".oga"
                Return "audio/ogg"
            ' ".ogg" returns a video type while ".oga" returns an audio type, so callers that
            ' branch on the leading "audio/" or "video/" follow the table as written.
            Case ".ogg"
                Return "video/ogg"
            Case ".ogv"
                Return "video/ogg"
            Case ".ogx"
                Return "application/ogg"
            Case ".one"
                Return "application/onenote"
            Case ".onea"
                Return "application/onenote"
            Case ".onetoc"
                Return "application/onenote"
            Case ".onetoc2"
                Return "application/onenote"
            Case ".onetmp"
                Return "application/onenote"
            Case ".onepkg"
                Return "application/onenote"
            Case ".osdx"
                Return "application/opensearchdescription+xml"
            Case ".otf"
                Return "font/otf"
            Case ".p10"
                Return "application/pkcs10"
            Case ".p12"
                Return "application/x-pkcs12"
            Case ".p7b"
                Return "application/x-pkcs7-certificates"
            Case ".p7c"
                Return "application/pkcs7-mime"
            Case ".p7m"
                Return "application/pkcs7-mime"
            Case ".p7r"
                Return "application/x-pkcs7-certreqresp"
            Case ".p7s"
                Return "application/pkcs7-signature"
            Case ".pbm"
                Return "image/x-portable-bitmap"
            Case ".pcx"
                Return "application/octet-stream"
            Case ".pcz"
                Return "application/octet-stream"
            Case ".pdf"
                Return "application/pdf"
            Case ".pfb"
                Return "application/octet-stream"
            Case ".pfm"
                Return "application/octet-stream"
            Case ".pfx"
                Return "application/x-pkcs12"
            Case ".pgm"
                Return "image/x-portable-graymap"
            Case ".pko"
                Return "application/vnd.ms-pki.pko"
            Case ".pma"
                Return "application/x-perfmon"
            Case ".pmc"
                Return "application/x-perfmon"
            Case ".pml"
                Return "application/x-perfmon"
            Case ".pmr"
                Return "application/x-perfmon"
            Case ".pmw"
                Return "application/x-perfmon"
            Case ".png"
                Return "image/png"
            Case ".pnm"
                Return "image/x-portable-anymap"
            Case ".pnz"
                Return "image/png"
            Case ".pot"
                Return "application/vnd.ms-powerpoint"
            Case ".potm"
                Return "application/vnd.ms-powerpoint.template.macroEnabled.12"
            Case ".potx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.template"
            Case ".ppam"
                Return "application/vnd.ms-powerpoint.addin.macroEnabled.12"
            Case ".ppm"
                Return "image/x-portable-pixmap"
            Case ".pps"
                Return "application/vnd.ms-powerpoint"
            Case ".ppsm"
                Return "application/vnd.ms-powerpoint.slideshow.macroEnabled.12"
            Case ".ppsx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.slideshow"
            Case ".ppt"
                Return "application/vnd.ms-powerpoint"
            Case ".pptm"
                Return "application/vnd.ms-powerpoint.presentation.macroEnabled.12"
            Case ".pptx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.presentation"
            Case ".prf"
                Return "application/pics-rules"
            Case ".prm"
                Return "application/octet-stream"
            Case ".prx"
                Return "application/octet-stream"
            Case ".ps"
                Return "application/postscript"
            Case ".psd"
                Return "application/octet-stream"
            Case ".psm"
                Return "application/octet-stream"
            Case ".psp"
                Return "application/octet-stream"
            Case ".pub"
                Return "application/x-mspublisher"
            Case ".qt"
                Return "video/quicktime"
            Case ".qtl"
                Return "application/x-quicktimeplayer"
            Case ".qxd"
                Return "application/octet-stream"
            Case ".ra"
                Return "audio/x-pn-realaudio"
            Case ".ram"
                Return "audio/x-pn-realaudio"
            Case ".rar"
                Return "application/octet-stream"
            Case ".ras"
                Return "image/x-cmu-raster"
            Case ".rf"
                Return "image/vnd.rn-realflash"
            Case ".rgb"
                Return "image/x-rgb"
            Case ".rm"
                Return "application/vnd.rn-realmedia"
            Case ".rmi"
                Return "audio/mid"
            Case ".roff"
                Return "application/x-troff"
            Case ".rpm"
                Return "audio/x-pn-realaudio-plugin"
            Case ".rtf"
                Return "application/rtf"
            Case ".rtx"
                Return "text/richtext"
            Case ".scd"
                Return "application/x-msschedule"
            Case ".sct"
                Return "text/scriptlet"
            Case ".sea"
                Return "application/octet-stream"
            Case ".setpay"
                Return "application/set-payment-initiation"
            Case ".setreg"
                Return "application/set-registration-initiation"
            Case ".sgml"
                Return "text/sgml"
            Case ".sh"
                Return "application/x-sh"
            Case ".shar"
                Return "application/x-shar"
            Case ".sit"
                Return "application/x-stuffit"
            Case ".sldm"
                Return "application/vnd.ms-powerpoint.slide.macroEnabled.12"
            Case ".sldx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.slide"
            Case ".smd"
                Return "audio/x-smd"
            Case ".smi"
                Return "application/octet-stream"
            Case ".smx"
                Return "audio/x-smd"
            Case ".smz"
                Return "audio/x-smd"
            Case ".snd"
                Return "audio/basic"
            Case ".snp"
                Return "application/octet-stream"
            Case ".spc"
                Return "application/x-pkcs7-certificates"
            Case ".spl"
                Return "application/futuresplash"
            Case ".spx"
                Return "audio/ogg"
            Case ".src"
                Return "application/x-wais-source"
            Case ".ssm"
                Return "application/streamingmedia"
            Case ".sst"
                Return "application/vnd.ms-pki.certstore"
            Case ".stl"
                Return "application/vnd.ms-pki.stl"
            Case ".sv4cpio"
                Return "application/x-sv4cpio"
            Case ".sv4crc"
                Return "application/x-sv4crc"
            Case ".svg"
                Return "image/svg+xml"
            Case ".svgz"
                Return "image/svg+xml"
            Case ".swf"
                Return "application/x-shockwave-flash"
            Case ".t"
                Return "application/x-troff"
            Case ".tar"
                Return "application/x-tar"
            Case ".tcl"
                Return "application/x-tcl"
            Case ".tex"
                Return "application/x-tex"
            Case ".texi"
                Return "application/x-texinfo"
            Case ".texinfo"
                Return "application/x-texinfo"
            Case ".tgz"
                Return "application/x-compressed"
            Case ".thmx"
                Return "application/vnd.ms-officetheme"
            Case ".thn"
                Return "application/octet-stream"
            Case ".tif"
                Return "image/tiff"
            Case ".tiff"
                Return "image/tiff"
            Case ".toc"
                Return "application/octet-stream"
            Case ".tr"
                Return "application/x-troff"
            Case ".trm"
                Return "application/x-msterminal"
            Case ".ts"
                Return "video/vnd.dlna.mpeg-tts"
            Case ".tsv"
                Return "text/tab-separated-values"
            Case ".ttc"
                Return "application/x-font-ttf"
            Case ".ttf"
                Return "application/x-font-ttf"
            Case ".tts"
                Return "video/vnd.dlna.mpeg-tts"
            Case ".txt"
                Return "text/plain"
            Case ".u32"
                Return "application/octet-stream"
            Case ".uls"
                Return "text/iuls"
            Case ".ustar"
                Return "application/x-ustar"
            Case ".vbs"
                Return "text/vbscript"
            Case ".vcf"
                Return "text/x-vcard"
            Case ".vcs"
                Return "text/plain"
            Case ".vdx"
                Return "application/vnd.ms-visio.viewer"
            Case ".vml"
                Return "text/xml"
            Case ".vsd"
                Return "application/vnd.visio"
            Case ".vss"
                Return "application/vnd.visio"
            Case ".vst"
                Return "application/vnd.visio"
            Case ".vsto"
                Return "application/x-ms-vsto"
            Case ".vsw"
                Return "application/vnd.visio"
            Case ".vsx"
                Return "application/vnd.visio"
            Case ".vtx"
                Return "application/vnd.visio"
            Case ".wasm"
                Return "application/wasm"
            Case ".wav"
                Return "audio/wav"
            Case ".wax"
                Return "audio/x-ms-wax"
            Case ".wbmp"
                Return "image/vnd.wap.wbmp"
            Case ".wcm"
                Return "application/vnd.ms-works"
            Case ".wdb"
                Return "application/vnd.ms-works"
            Case ".webm"
                Return "video/webm"
            Case ".webmanifest"
                Return "application/manifest+json"
            Case ".webp"
                Return "image/webp"
            Case ".wks"
                Return "application/vnd.ms-works"
            Case ".wm"
                Return "video/x-ms-wm"
            Case ".wma"
                Return "audio/x-ms-wma"
            Case ".wmd"
                Return "application/x-ms-wmd"
            Case ".wmf"
                Return "application/x-msmetafile"
            Case ".wml"
                Return "text/vnd.wap.wml"
            Case ".wmlc"
                Return "application/vnd.wap.wmlc"
            Case ".wmls"
                Return "text/vnd.wap.wmlscript"
            Case ".wmlsc"
                Return "application/vnd.wap.wmlscriptc"
            Case ".wmp"
                Return "video/x-ms-wmp"
            Case ".wmv"
                Return "video/x-ms-wmv"
            Case ".wmx"
                Return "video/x-ms-wmx"
            Case ".wmz"
                Return "application/x-ms-wmz"
            Case ".woff"
                Return "application/font-woff"
            Case ".woff2"
                Return "font/woff2"
            Case ".wps"
                Return "application/vnd.ms-works"
            Case ".wri"
                Return "application/x-mswrite"
            Case ".wrl"
                Return "x-world/x-vrml"
            Case ".wrz"
                Return "x-world/x-vrml"
            Case ".wsdl"
                Return "text/xml"
            Case ".wtv"
                Return "video/x-ms-wtv"
            Case ".wvx"
                Return "video/x-ms-wvx"
            Case ".x"
                Return "application/directx"
            Case ".xaf"
                Return "x-world/x-vrml"
            Case ".xaml"
                Return "application/xaml+xml"
            Case ".xap"
                Return "application/x-silverlight-app"
            Case ".xbap"
                Return "application/x-ms-xbap"
            Case ".xbm"
                Return "image/x-xbitmap"
            Case ".xdr"
                Return "text/plain"
            Case ".xht"
                Return "application/xhtml+xml"
            Case ".xhtml"
                Return "application/xhtml+xml"
            Case ".xla"
                Return "application/vnd.ms-excel"
            Case ".xlam"
                Return "application/vnd.ms-excel.addin.macroEnabled.12"
            Case ".xlc"
                Return "application/vnd.ms-excel"
            Case ".xlm"
                Return "application/vnd.ms-excel"
            Case ".xls"
                Return "application/vnd.ms-excel"
            Case ".xlsb"
                Return "application/vnd.ms-excel.sheet.binary.macroEnabled.12"
            Case ".xlsm"
                Return "application/vnd.ms-excel.sheet.macroEnabled.12"
            Case ".xlsx"
                Return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
            Case ".xlt"
                Return "application/vnd.ms-excel"
            Case ".xltm"
                Return "application/vnd.ms-excel.template.macroEnabled.12"
            Case ".xltx"
                Return "application/vnd.openxmlformats-officedocument.spreadsheetml.template"
            Case ".xlw"
                Return "application/vnd.ms-excel"
            Case ".xml"
                Return "text/xml"
            Case ".xof"
                Return "x-world/x-vrml"
            Case ".xpm"
                Return "image/x-xpixmap"
            Case ".xps"
                Return "application/vnd.ms-xpsdocument"
            Case ".xsd"
                Return "text/xml"
            Case ".xsf"
                Return "text/xml"
            Case ".xsl"
                Return "text/xml"
            Case ".xslt"
                Return "text/xml"
            Case ".xsn"
                Return "application/octet-stream"
            Case ".xtp"
                Return "application/octet-stream"
            Case ".xwd"
                Return "image/x-xwindowdump"
            Case ".z"
                Return "application/x-compress"
            Case ".zip"
                Return "application/x-zip-compressed"
            ' Reached for any extension with no exact Case, including empty and Nothing input.
            Case Else
                Return DefaultMime
        End Select
    End Function
    ''' <summary>
    ''' Builds a new options object on every read, so each caller gets its own instance.
    ''' System.Text.Json locks an options object once it has been used, but a fresh one can still be
    ''' changed without affecting other callers. Keep the returned value when serializing
    ''' repeatedly, since each instance builds its own metadata cache.
    ''' </summary>
    Public Shared ReadOnly Property JsonSerializerOptions As JsonSerializerOptions
        Get
            ' WriteIndented produces multi-line output. PropertyNameCaseInsensitive lets "guid"
            ' bind to Guid when reading. AllowOutOfOrderMetadataProperties accepts metadata such
            ' as $type after ordinary properties instead of requiring it first.
            Dim R = New JsonSerializerOptions With {
                .WriteIndented = True,
                .PropertyNameCaseInsensitive = True,
                .AllowOutOfOrderMetadataProperties = True
            }
            ' SydadexJsonEnumConverter goes into the options' converter list, which
            ' System.Text.Json consults before its built-in converters for every type the
            ' converter reports it can handle.
            R.Converters.Add(New SydadexJsonEnumConverter)
            ' Members marked JsonEncrypted are written encrypted and read decrypted.
            R.TypeInfoResolver = JsonEncryptedConverter.TypeInfoResolver
            Return R
        End Get
    End Property
    ''' <summary>
    ''' Environment.WorkingSet is in bytes. Dividing by 1048576 (1024 × 1024) gives megabytes, and
    ''' RoundDouble(2) keeps two decimals, so 157286400 bytes gives 150.00. VB's / operator yields a
    ''' Double, so no integer truncation happens before rounding.
    ''' </summary>
    Public Shared ReadOnly Property MemoryInMb As Double
        Get
            Return (Environment.WorkingSet / 1048576).RoundDouble(2)
        End Get
    End Property
    ''' <summary>
    ''' The peak is the highest working set the process has reached so far, in the same megabyte
    ''' units and rounding as MemoryInMb.
    ''' </summary>
    Public Shared ReadOnly Property PeakMemoryInMb As Double
        Get
            ' The Process object holds an operating-system handle. Using disposes it even though
            ' Return leaves the block early.
            Using CurrentProcess = Process.GetCurrentProcess
                Return (CurrentProcess.PeakWorkingSet64 / 1048576).RoundDouble(2)
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Despite the 64 in its name, this returns megabytes, not bytes. PrivateMemorySize64 is
    ''' divided by 1048576 and rounded to two decimals, so 52428800 bytes gives 50.00.
    ''' </summary>
    Public Shared ReadOnly Property PrivateMemorySize64 As Double
        Get
            Using CurrentProcess = Process.GetCurrentProcess
                Return (CurrentProcess.PrivateMemorySize64 / 1048576).RoundDouble(2)
            End Using
        End Get
    End Property
End Class
