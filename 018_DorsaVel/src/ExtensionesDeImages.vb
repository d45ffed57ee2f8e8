' Turns Images16, Images24 and Images32 values into WPF image sources, with one Select Case per
' size and the overload chosen at compile time from the argument's enum type. Most members load a
' bundled file through Recursos.BitmapImage from the folder of the matching size. Chart types
' other than the horizontal bars come from the DevExpress chart icon set through
' DXFunctions.CargarImagenDevExpress. Loading comes from ImagenesAnimadas.LoadingAnimado. Any
' value without a branch yields Nothing, so callers must cope with a missing image.
Imports ValmeZo
Imports DorsaVel.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Public Module ExtensionesDeImages
    ''' <summary>
    ''' Every call goes back to Recursos or DXFunctions, so any caching depends on those helpers;
    ''' paths are absolute resource paths under /Resources/img/16x16 and must name a file bundled
    ''' with the application.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToImageSource(img As Common.Images16) As ImageSource
        Select Case img
            ' Each folder state has its own file with the folder_ prefix, except the plain folder,
            ' which is folder.png.
            Case Images16.Folder
                Return Recursos.BitmapImage("/Resources/img/16x16/folder.png")
            Case Images16.FolderAdd
                Return Recursos.BitmapImage("/Resources/img/16x16/folder_add.png")
            Case Images16.FolderInfo
                Return Recursos.BitmapImage("/Resources/img/16x16/folder_information.png")
            Case Images16.FolderWarning
                Return Recursos.BitmapImage("/Resources/img/16x16/folder_warning.png")
            Case Images16.FolderNew
                Return Recursos.BitmapImage("/Resources/img/16x16/folder_new.png")
            Case Images16.FolderForbidden
                Return Recursos.BitmapImage("/Resources/img/16x16/folder_forbidden.png")
            ' File names often differ from member names, as with Catalog loading book_open.png and
            ' BusinessItem loading bullet_ball_blue.png, so replacing artwork means searching by
            ' file name, not by member.
            Case Images16.Catalog
                Return Recursos.BitmapImage("/Resources/img/16x16/book_open.png")
            Case Images16.BusinessItem
                Return Recursos.BitmapImage("/Resources/img/16x16/bullet_ball_blue.png")
            ' DimensionAddition and DimensionSubstraction reuse the navigate_plus and
            ' navigate_minus arrows rather than files named after dimensions.
            Case Images16.DimensionDate
                Return Recursos.BitmapImage("/Resources/img/16x16/dimension_date.png")
            Case Images16.DimensionNumber
                Return Recursos.BitmapImage("/Resources/img/16x16/dimension_number.png")
            ' DimensionInfo and Information both load information2.png, so replacing that file
            ' changes both icons.
            Case Images16.DimensionInfo
                Return Recursos.BitmapImage("/Resources/img/16x16/information2.png")
            Case Images16.DimensionAddition
                Return Recursos.BitmapImage("/Resources/img/16x16/navigate_plus.png")
            Case Images16.DimensionSubstraction
                Return Recursos.BitmapImage("/Resources/img/16x16/navigate_minus.png")
            Case Images16.DimensionEqual
                Return Recursos.BitmapImage("/Resources/img/16x16/equal.png")
            Case Images16.DimensionSummary
                Return Recursos.BitmapImage("/Resources/img/16x16/summary.png")
            Case Images16.DimensionHierarchy
                Return Recursos.BitmapImage("/Resources/img/16x16/hierarchy.png")
            ' The faded blue ball is its own file; no opacity is applied in code.
            Case Images16.BallBlueOpacity
                Return Recursos.BitmapImage("/Resources/img/16x16/bullet_ball_blue_opacity.png")
            Case Images16.SquareYellow
                Return Recursos.BitmapImage("/Resources/img/16x16/bullet_square_yellow.png")
            Case Images16.SquareBlue
                Return Recursos.BitmapImage("/Resources/img/16x16/bullet_square_blue.png")
            Case Images16.SquareRed
                Return Recursos.BitmapImage("/Resources/img/16x16/bullet_square_red.png")
            Case Images16.Link
                Return Recursos.BitmapImage("/Resources/img/16x16/link.png")
            Case Images16.Forbidden
                Return Recursos.BitmapImage("/Resources/img/16x16/forbidden.png")
            ' Server, ServerUnknown, AmazonS3, GitHub and Norteren use the same file names as
            ' their Images32 counterparts, only in the 16x16 folder.
            Case Images16.Server
                Return Recursos.BitmapImage("/Resources/img/16x16/server.png")
            Case Images16.ServerUnknown
                Return Recursos.BitmapImage("/Resources/img/16x16/server_unknown.png")
            Case Images16.AmazonS3
                Return Recursos.BitmapImage("/Resources/img/16x16/amazon_s3.png")
            Case Images16.GitHub
                Return Recursos.BitmapImage("/Resources/img/16x16/github.png")
            Case Images16.Norteren
                Return Recursos.BitmapImage("/Resources/img/16x16/norteren.png")
            Case Images16.Information
                Return Recursos.BitmapImage("/Resources/img/16x16/information2.png")
            Case Images16.Gear
                Return Recursos.BitmapImage("/Resources/img/16x16/gear.png")
            Case Images16.Branch
                Return Recursos.BitmapImage("/Resources/img/16x16/branch.png")
            Case Images16.Package
                Return Recursos.BitmapImage("/Resources/img/16x16/package.png")
            Case Images16.Document
                Return Recursos.BitmapImage("/Resources/img/16x16/document.png")
            Case Images16.DocumentChart
                Return Recursos.BitmapImage("/Resources/img/16x16/document_chart.png")
            Case Images16.Flash
                Return Recursos.BitmapImage("/Resources/img/16x16/flash.png")
            ' Database loads data.png, and DatabaseView loads the only GIF read from the 16x16
            ' folder, so it keeps that file's GIF format.
            Case Images16.Database
                Return Recursos.BitmapImage("/Resources/img/16x16/data.png")
            Case Images16.DatabaseView
                Return Recursos.BitmapImage("/Resources/img/16x16/icon_databaseview.gif")
            Case Images16.TableSql
                Return Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
            ' The selected table state is a separate image, table_selection_all.png, not a tint of
            ' table_sql.png.
            Case Images16.TableSqlSelected
                Return Recursos.BitmapImage("/Resources/img/16x16/table_selection_all.png")
            Case Images16.Calculator
                Return Recursos.BitmapImage("/Resources/img/16x16/calculator.png")
            ' Flag files carry capitalised country or region names, unlike the lowercase names
            ' elsewhere; FlagEngland loads United_Kingdom.png and FlagArab loads Arab_League.png,
            ' and the same names repeat in the 32x32 folder.
            Case Images16.FlagEngland
                Return Recursos.BitmapImage("/Resources/img/16x16/United_Kingdom.png")
            Case Images16.FlagFrance
                Return Recursos.BitmapImage("/Resources/img/16x16/France.png")
            Case Images16.FlagGermany
                Return Recursos.BitmapImage("/Resources/img/16x16/Germany.png")
            Case Images16.FlagPortugal
                Return Recursos.BitmapImage("/Resources/img/16x16/Portugal.png")
            Case Images16.FlagSpain
                Return Recursos.BitmapImage("/Resources/img/16x16/Spain.png")
            Case Images16.FlagCatalonia
                Return Recursos.BitmapImage("/Resources/img/16x16/Catalonia.png")
            Case Images16.FlagBasque
                Return Recursos.BitmapImage("/Resources/img/16x16/Basque_Country.png")
            Case Images16.FlagItaly
                Return Recursos.BitmapImage("/Resources/img/16x16/Italy.png")
            Case Images16.FlagArab
                Return Recursos.BitmapImage("/Resources/img/16x16/Arab_League.png")
            Case Images16.FlagNorway
                Return Recursos.BitmapImage("/Resources/img/16x16/Norway.png")
            Case Images16.FlagRussia
                Return Recursos.BitmapImage("/Resources/img/16x16/Russian_Federation.png")
            ' DevExpress chart icons are requested by the group "chart" and a file name that
            ' already carries the _16x16 size suffix.
            Case Images16.ChartBar
                Return DXFunctions.CargarImagenDevExpress("chart", "Bar_16x16.png")
            Case Images16.ChartStackedBar
                Return DXFunctions.CargarImagenDevExpress("chart", "StackedBar_16x16.png")
            Case Images16.ChartFullStackedBar
                Return DXFunctions.CargarImagenDevExpress("chart", "FullStackedBar_16x16.png")
            ' The three horizontal-bar charts load local files named in the DevExpress style from
            ' the application's own 16x16 folder instead of calling DXFunctions.
            Case Images16.ChartHorizontalBar
                Return Recursos.BitmapImage("/Resources/img/16x16/BarHorizontal_16x16.png")
            Case Images16.ChartStackedHorizontalBar
                Return Recursos.BitmapImage("/Resources/img/16x16/StackedBarHorizontal_16x16.png")
            Case Images16.ChartFullStackedHorizontalBar
                Return Recursos.BitmapImage("/Resources/img/16x16/FullStackedBarHorizontal_16x16.png")
            Case Images16.ChartLine
                Return DXFunctions.CargarImagenDevExpress("chart", "Line_16x16.png")
            Case Images16.ChartSpline
                Return DXFunctions.CargarImagenDevExpress("chart", "Spline_16x16.png")
            Case Images16.ChartArea
                Return DXFunctions.CargarImagenDevExpress("chart", "Area_16x16.png")
            Case Images16.ChartSplineArea
                Return DXFunctions.CargarImagenDevExpress("chart", "SplineArea_16x16.png")
            Case Images16.ChartStackedArea
                Return DXFunctions.CargarImagenDevExpress("chart", "StackedArea_16x16.png")
            Case Images16.ChartStackedSplineArea
                Return DXFunctions.CargarImagenDevExpress("chart", "StackedSplineArea_16x16.png")
            Case Images16.ChartFullStackedArea
                Return DXFunctions.CargarImagenDevExpress("chart", "FullStackedArea_16x16.png")
            Case Images16.ChartFullStackedSplineArea
                Return DXFunctions.CargarImagenDevExpress("chart", "FullStackedSplineArea_16x16.png")
            Case Images16.ChartPie
                Return DXFunctions.CargarImagenDevExpress("chart", "Pie_16x16.png")
            ' ChartDonut loads PieStyleDonut and ChartPointsXY loads Point, so the DevExpress
            ' names differ from the member names.
            Case Images16.ChartDonut
                Return DXFunctions.CargarImagenDevExpress("chart", "PieStyleDonut_16x16.png")
            Case Images16.ChartPointsXY
                Return DXFunctions.CargarImagenDevExpress("chart", "Point_16x16.png")
            Case Images16.ChartBubble
                Return DXFunctions.CargarImagenDevExpress("chart", "Bubble_16x16.png")
            Case Images16.Check
                Return Recursos.BitmapImage("/Resources/img/16x16/check.png")
            ' Loading returns the animated image from ImagenesAnimadas instead of a file, and
            ' RedLoading reads loading_red.gif from /Resources/img outside the size folders;
            ' Images24 uses the same two sources, so both sizes show the same image for these.
            Case Images16.Loading
                Return ImagenesAnimadas.LoadingAnimado
            Case Images16.RedLoading
                Return Recursos.BitmapImage("/Resources/img/loading_red.gif")
            Case Images16.Delete
                Return Recursos.BitmapImage("/Resources/img/16x16/delete.png")
            Case Images16.Warning
                Return Recursos.BitmapImage("/Resources/img/16x16/warning.png")
            Case Images16.Youtube
                Return Recursos.BitmapImage("/Resources/img/16x16/youtube.png")
            Case Images16.Vimeo
                Return Recursos.BitmapImage("/Resources/img/16x16/vimeo.png")
            ' Video loads media_play_green.png, the only one of these three whose file is not
            ' named after the member.
            Case Images16.Video
                Return Recursos.BitmapImage("/Resources/img/16x16/media_play_green.png")
            ' The number in each Calendar member matches the number in its file name, from
            ' calendar_1 to calendar_52.
            Case Images16.Calendar1
                Return Recursos.BitmapImage("/Resources/img/16x16/calendar_1.png")
            Case Images16.Calendar7
                Return Recursos.BitmapImage("/Resources/img/16x16/calendar_7.png")
            Case Images16.Calendar31
                Return Recursos.BitmapImage("/Resources/img/16x16/calendar_31.png")
            Case Images16.Calendar52
                Return Recursos.BitmapImage("/Resources/img/16x16/calendar_52.png")
            ' Any member without a Case returns Nothing rather than throwing, so a new Images16
            ' member needs its own branch here to show an icon.
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Unlike the other two overloads this one is typed BitmapImage, so every branch must produce a
    ''' value convertible to BitmapImage; the sized files come from /Resources/img/24x24.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToImageSource(img As Common.Images24) As BitmapImage
        Select Case img
            Case Images24.Clock
                Return Recursos.BitmapImage("/Resources/img/24x24/clock.png")
            Case Images24.Check
                Return Recursos.BitmapImage("/Resources/img/24x24/check.png")
            ' Loading and RedLoading reuse the same sources as the 16-pixel overload, with nothing
            ' sized for 24.
            Case Images24.Loading
                Return ImagenesAnimadas.LoadingAnimado
            Case Images24.RedLoading
                Return Recursos.BitmapImage("/Resources/img/loading_red.gif")
            Case Images24.Delete
                Return Recursos.BitmapImage("/Resources/img/24x24/delete.png")
            ' Members without a branch yield Nothing, as in the other overloads.
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Large-icon lookup following the 16-pixel pattern: local files under /Resources/img/32x32 and
    ''' DevExpress chart names with the _32x32 suffix.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToImageSource(img As Common.Images32) As ImageSource
        Select Case img
            Case Images32.Folder
                Return Recursos.BitmapImage("/Resources/img/32x32/folder.png")
            Case Images32.Server
                Return Recursos.BitmapImage("/Resources/img/32x32/server.png")
            Case Images32.ServerUnknown
                Return Recursos.BitmapImage("/Resources/img/32x32/server_unknown.png")
            Case Images32.AmazonS3
                Return Recursos.BitmapImage("/Resources/img/32x32/amazon_s3.png")
            Case Images32.GitHub
                Return Recursos.BitmapImage("/Resources/img/32x32/github.png")
            Case Images32.Norteren
                Return Recursos.BitmapImage("/Resources/img/32x32/norteren.png")
            ' Worker, FlagGeneric and SquareGreen have branches only in this overload, so their
            ' icons exist only at 32 pixels.
            Case Images32.Worker
                Return Recursos.BitmapImage("/Resources/img/32x32/worker.png")
            Case Images32.DocumentChart
                Return Recursos.BitmapImage("/Resources/img/32x32/document_chart.png")
            Case Images32.FlagGeneric
                Return Recursos.BitmapImage("/Resources/img/32x32/flag_generic.png")
            Case Images32.FlagEngland
                Return Recursos.BitmapImage("/Resources/img/32x32/United_Kingdom.png")
            Case Images32.FlagFrance
                Return Recursos.BitmapImage("/Resources/img/32x32/France.png")
            Case Images32.FlagGermany
                Return Recursos.BitmapImage("/Resources/img/32x32/Germany.png")
            Case Images32.FlagPortugal
                Return Recursos.BitmapImage("/Resources/img/32x32/Portugal.png")
            Case Images32.FlagSpain
                Return Recursos.BitmapImage("/Resources/img/32x32/Spain.png")
            Case Images32.FlagCatalonia
                Return Recursos.BitmapImage("/Resources/img/32x32/Catalonia.png")
            Case Images32.FlagBasque
                Return Recursos.BitmapImage("/Resources/img/32x32/Basque_Country.png")
            Case Images32.FlagItaly
                Return Recursos.BitmapImage("/Resources/img/32x32/Italy.png")
            Case Images32.FlagArab
                Return Recursos.BitmapImage("/Resources/img/32x32/Arab_League.png")
            Case Images32.FlagNorway
                Return Recursos.BitmapImage("/Resources/img/32x32/Norway.png")
            Case Images32.FlagRussia
                Return Recursos.BitmapImage("/Resources/img/32x32/Russian_Federation.png")
            ' The DevExpress chart names match the 16-pixel ones except for the size suffix, so a
            ' chart type added there needs a matching _32x32 entry here.
            Case Images32.ChartBar
                Return DXFunctions.CargarImagenDevExpress("chart", "Bar_32x32.png")
            Case Images32.ChartStackedBar
                Return DXFunctions.CargarImagenDevExpress("chart", "StackedBar_32x32.png")
            Case Images32.ChartFullStackedBar
                Return DXFunctions.CargarImagenDevExpress("chart", "FullStackedBar_32x32.png")
            ' As in the 16-pixel overload, the horizontal bars are local files named like
            ' DevExpress icons, here in the 32x32 folder.
            Case Images32.ChartHorizontalBar
                Return Recursos.BitmapImage("/Resources/img/32x32/BarHorizontal_32x32.png")
            Case Images32.ChartStackedHorizontalBar
                Return Recursos.BitmapImage("/Resources/img/32x32/StackedBarHorizontal_32x32.png")
            Case Images32.ChartFullStackedHorizontalBar
                Return Recursos.BitmapImage("/Resources/img/32x32/FullStackedBarHorizontal_32x32.png")
            Case Images32.ChartLine
                Return DXFunctions.CargarImagenDevExpress("chart", "Line_32x32.png")
            Case Images32.ChartSpline
                Return DXFunctions.CargarImagenDevExpress("chart", "Spline_32x32.png")
            Case Images32.ChartArea
                Return DXFunctions.CargarImagenDevExpress("chart", "Area_32x32.png")
            Case Images32.ChartSplineArea
                Return DXFunctions.CargarImagenDevExpress("chart", "SplineArea_32x32.png")
            Case Images32.ChartStackedArea
                Return DXFunctions.CargarImagenDevExpress("chart", "StackedArea_32x32.png")
            Case Images32.ChartStackedSplineArea
                Return DXFunctions.CargarImagenDevExpress("chart", "StackedSplineArea_32x32.png")
            Case Images32.ChartFullStackedArea
                Return DXFunctions.CargarImagenDevExpress("chart", "FullStackedArea_32x32.png")
            Case Images32.ChartFullStackedSplineArea
                Return DXFunctions.CargarImagenDevExpress("chart", "FullStackedSplineArea_32x32.png")
            Case Images32.ChartPie
                Return DXFunctions.CargarImagenDevExpress("chart", "Pie_32x32.png")
            Case Images32.ChartDonut
                Return DXFunctions.CargarImagenDevExpress("chart", "PieStyleDonut_32x32.png")
            Case Images32.ChartPointsXY
                Return DXFunctions.CargarImagenDevExpress("chart", "Point_32x32.png")
            Case Images32.ChartBubble
                Return DXFunctions.CargarImagenDevExpress("chart", "Bubble_32x32.png")
            Case Images32.SquareBlue
                Return Recursos.BitmapImage("/Resources/img/32x32/bullet_square_blue.png")
            Case Images32.SquareGreen
                Return Recursos.BitmapImage("/Resources/img/32x32/bullet_square_green.png")
            Case Images32.SquareRed
                Return Recursos.BitmapImage("/Resources/img/32x32/bullet_square_red.png")
            ' Any Images32 value not listed above, including one added later, yields Nothing.
            Case Else
                Return Nothing
        End Select
    End Function
End Module
