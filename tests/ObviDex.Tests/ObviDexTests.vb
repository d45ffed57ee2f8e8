' Checks three behaviours: duplicating a report adds a second report with a different name and a
' different sheet Guid, user properties survive a save and a fresh read of the same config file,
' and ReadOnlyMode keeps True only once it has been set twice.
Imports System.IO
Imports ValmeZo

Public Class ObviDexTests

    <Fact>
    Public Sub Duplicate_PutsACopyWithItsOwnNameAndSheetsBesideTheReport()
        Dim dashboard As New Dashboard()
        Dim report = dashboard.NewReport("Sales")

        Dim copy = report.Duplicate()

        Assert.Equal(2, dashboard.Reports.Count)
        Assert.NotEqual(report.Name, copy.Name)
        ' The sheet Guids must differ as well, so the copy gets sheets of its own. Single also
        ' asserts that each report holds exactly one sheet.
        Assert.NotEqual(report.Sheets.Single.Guid, DirectCast(copy, Report).Sheets.Single.Guid)
    End Sub

    <Fact>
    Public Sub UserProperties_SaveAndReadBackTheRecentFiles()
        Dim props As New AnalysisUserProperties
        ' A Guid file name in the temp folder keeps separate runs from reading each other's
        ' settings.
        props.FileInfo = New FileInfo(Path.Combine(Path.GetTempPath(), System.Guid.NewGuid.ToString("N") & ".config"))
        Dim report As New FileInfo(Path.Combine(Path.GetTempPath(), "sales.rep"))
        Dim entry As New AnalysisRecentFile With {.Location = report.ToFileLocation}
        props.RecentFiles.Add(entry)
        props.ShowBetaFeatures = True
        props.Save()

        ' The file is deserialized into a new object, so the asserts check what Save wrote rather
        ' than the props object in memory.
        Dim read = props.FileInfo.TrySydadexDeserialize(Of AnalysisUserProperties)

        Assert.True(read.ShowBetaFeatures)
        Dim recent = Assert.Single(read.RecentFiles)
        Assert.Equal(entry.DisplayPath, recent.DisplayPath)
        Assert.False(recent.IsJob)
    End Sub

    <Fact>
    Public Sub ReadOnlyMode_OutsideTheViewerDropsTheStoredValueButKeepsTheUsersChoice()
        Dim props As New AnalysisUserProperties

        Assert.False(props.ReadOnlyMode)
        props.ReadOnlyMode = True
        ' The first set to True is expected to read back as False; only the repeated set is kept.
        Assert.False(props.ReadOnlyMode)
        props.ReadOnlyMode = True
        Assert.True(props.ReadOnlyMode)
    End Sub

End Class
