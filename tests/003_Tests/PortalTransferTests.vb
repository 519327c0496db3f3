Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports Evriria.Configuration
Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' The exchange file as ProjectExplorer uses it: the schema and the sections catalogue beside the
''' executable, Import and CopyToProject into a new project with default load factors and
''' combinations, and Import of the project's file, CopyFromProject and Export to write it back.
''' The test file is a two-bay duo-pitched portal frame with purlins on every rafter.
''' </summary>
Public Class PortalTransferTests

    ''' <summary>
    ''' The schema, the catalogues and the TestData folder are all read from the folder the test
    ''' assembly runs from.
    ''' </summary>
    Private Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly SchemaPath As String = Path.Combine(Folder, "PortalTransfer.xsd")
    Private Shared ReadOnly SourcePath As String = Path.Combine(Folder, "TestData", "PortalFrame.xml")

    Shared Sub New()
        ' Runs once before the class is first used, so every test works against the same loaded
        ' sections catalogue and wind uplift lookup.
        Evriria.Solrorel.Sections.Sections.SharedInstance.Import(Path.Combine(Folder, "Sections.xml"), "", Path.Combine(Folder, "WindUpliftLookUp.xml"), "")
    End Sub

    ''' <summary>
    ''' ProjectExplorer.ImportProject, with the purlin settings accepted as offered.
    ''' </summary>
    Private Shared Function ImportProject(ByVal transferPath As String, Optional ByVal recent As PortalTransfers = Nothing) As Project
        Dim transfer As New PortalTransfer()
        ' Import reads the file and checks it against the schema; True means it was taken.
        Assert.True(transfer.Import(transferPath, SchemaPath))
        ' Only when a recent list is passed is the transfer's header copied out and added to it,
        ' which is how the round-trip test fills its list.
        If recent IsNot Nothing Then
            Dim header As New ProjectHeader()
            transfer.CopyToProjectHeader(header)
            recent.Add(header)
        End If
        ' Marking the request handled takes the offered purlin settings; without this
        ' CopyToProject answers "Import Cancelled", as the last test shows.
        AddHandler transfer.RequestingImportedPurlinSettings, Sub(sender, e) e.Handled = True
        Project.SharedInstance = New Project()
        Project.SharedInstance.LoadFactors.SetDefaults()
        Project.SharedInstance.LoadCombinations.SetDefaults()
        ' CopyToProject answers an empty string on success and a message otherwise.
        Assert.Equal("", transfer.CopyToProject(Project.SharedInstance))
        ' The project is also left as the shared instance, which the round-trip test relies on
        ' when it exports Project.SharedInstance.
        Return Project.SharedInstance
    End Function

    ''' <summary>
    ''' ProjectExplorer.ExportProject: the file the project came from is imported again, the
    ''' project is copied over it and the result is written to a new file.
    ''' </summary>
    Private Shared Function ExportProject(ByVal prj As Project) As String
        ' A new GUID in the name keeps repeated runs from colliding; the caller deletes the file.
        Dim target As String = Path.Combine(Path.GetTempPath(), "fastrak-test-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim transfer As New PortalTransfer()
        ' The file named by the project's PortalTransferPath is imported again, and the project is
        ' copied over it before it is written.
        Assert.True(transfer.Import(prj.PortalTransferPath, SchemaPath))
        transfer.CopyFromProject(prj, "Fastrak tests")
        transfer.Export(target)
        Return target
    End Function

    ''' <summary>
    ''' The roof, frames, their along-building bays and each bay's purlins: side, span and position across
    ''' the building to the nearest millimetre.
    ''' </summary>
    Private Shared Function Layout(ByVal prj As Project) As String
        ' All values go into one "|"-separated string, so two projects compare with a single
        ' Assert.Equal and parts can be checked with Assert.Contains.
        Dim text As New StringBuilder()
        With prj.BuildingDimensions
            ' The "0" format rounds to whole millimetres, giving text such as "apex 8261".
            text.AppendFormat("{0} apex {1:0} sheeting {2:0}|", .RoofType, .ApexHeight_mm, .RoofSheetingDimension_mm)
        End With
        For Each frame As BuildingDimensionsFrame In prj.BuildingDimensions.BuildingDimensionsFrames
            text.AppendFormat("frame {0:0} {1:0} {2:0} {3:0}|", frame.Origin_mm.X, frame.Origin_mm.Y, frame.Width_mm, frame.Length_mm)
            For Each bay As Bay In frame.BuildingBays.AlongTheBuildingBays
                text.AppendFormat("bay {0:0} {1:0}|", bay.BayOrigin_mm.X, bay.BaySize_mm)
                For Each purlin As BayPurlin In bay.BayPurlins
                    ' The purlin's Y start coordinate is its position across the building.
                    text.AppendFormat("{0} {1} {2:0} {3}|", purlin.BayPosition, purlin.SpanType, purlin.StartCoordinates_mm.Y, purlin.SelectedSectionName)
                Next
            Next
        Next
        Return text.ToString()
    End Function

    <Fact>
    Public Sub ExportedProjectValidatesAgainstTheShippedSchema()
        Dim exported As String = ExportProject(ImportProject(SourcePath))
        Dim problems As New List(Of String)
        Dim settings As New XmlReaderSettings()
        ' A Nothing namespace takes the target namespace from the schema file itself.
        settings.Schemas.Add(Nothing, SchemaPath)
        settings.ValidationType = ValidationType.Schema
        ' Warnings are reported too, so a warning fails the test as surely as an error.
        settings.ValidationFlags = settings.ValidationFlags Or XmlSchemaValidationFlags.ReportValidationWarnings
        AddHandler settings.ValidationEventHandler, Sub(sender, e) problems.Add(e.Message)
        ' Validation happens only as the reader moves, so the loop reads the file to its end and
        ' the handler collects every message.
        Using reader As XmlReader = XmlReader.Create(exported, settings)
            While reader.Read()
            End While
        End Using
        ' The file is deleted before the assertion, so a failing test does not leave it behind.
        File.Delete(exported)
        Assert.Empty(problems)
    End Sub

    <Fact>
    Public Sub ImportOfTheExportGivesBackTheSameProjectAndJoinsTheRecentList()
        Dim original As String = Layout(ImportProject(SourcePath))
        ' From the test file: a duo-pitched roof, one 20000 by 12000 frame at the origin, a first
        ' bay at 0 that is 6000 long, and a left-hand purlin at 1500.
        Assert.Contains("DuoPitched apex 8261 sheeting 211|frame 0 0 20000 12000|bay 0 6000|LeftHand SingleSpan 1500 P205/170|", original)
        Assert.Contains("RightHand SingleSpan 12500 P205/170|", original)
        Dim exported As String = ExportProject(Project.SharedInstance)
        Dim recent As New PortalTransfers()
        ' Importing the export must give the same layout string, and the passed list records the
        ' file's header.
        Assert.Equal(original, Layout(ImportProject(exported, recent)))

        Dim recentPath As String = Path.Combine(Path.GetTempPath(), "fastrak-test-recent-" & Guid.NewGuid().ToString("N") & ".xml")
        ' Saving and loading again checks that the recent list keeps one entry, with the exported
        ' path and the title read from the file.
        recent.Save(recentPath)
        Dim reloaded As New PortalTransfers()
        reloaded.Load(recentPath, SchemaPath)
        File.Delete(recentPath)
        File.Delete(exported)
        Assert.Equal(1, reloaded.Count)
        Assert.Equal(exported, reloaded.PortalTransferPath(0))
        Assert.Equal("Test shed", reloaded(0).Title)
    End Sub

    <Fact>
    Public Sub MissingOrMalformedFilesAreRefused()
        Dim transfer As New PortalTransfer()
        ' A missing file gives False, while malformed XML throws an XmlException out of Import.
        Assert.False(transfer.Import(Path.Combine(Folder, "TestData", "Missing.xml"), SchemaPath))
        Dim malformed As String = Path.Combine(Path.GetTempPath(), "fastrak-test-" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(malformed, "<PortalTransfer><General></PortalTransfer>")
        Assert.Throws(Of XmlException)(Function() transfer.Import(malformed, SchemaPath))
        File.Delete(malformed)
    End Sub

    <Fact>
    Public Sub ASiteWithAnEmptyListOfBuildingGapsImports()
        Dim withoutGaps As String = Path.Combine(Path.GetTempPath(), "fastrak-test-" & Guid.NewGuid().ToString("N") & ".xml")
        ' Puts an empty BuildingGaps element after SiteGroundLevels; the file must still pass the
        ' schema and import.
        File.WriteAllText(withoutGaps, File.ReadAllText(SourcePath).Replace("<SiteGroundLevels /></Site>", "<SiteGroundLevels /><BuildingGaps /></Site>"))
        Dim transfer As New PortalTransfer()
        Assert.True(transfer.Import(withoutGaps, SchemaPath))
        File.Delete(withoutGaps)
    End Sub

    <Fact>
    Public Sub PurlinSettingsAreRequestedWithDefaultsFromTheApplicationSettings()
        ' The second argument is a default for a setting not yet present; the values changed here
        ' are put back in Finally, because SharedInstance is shared by every test.
        ApplicationSettings.SharedInstance("DeflectionLimit_Downward", "180").Value = "200"
        ApplicationSettings.SharedInstance("DeflectionLimit_Upward", "150").Value = "125"
        ApplicationSettings.SharedInstance("MinimumSpanForP3xxSections_mm", "6100").Value = "5000"
        Try
            Dim transfer As New PortalTransfer()
            transfer.Import(SourcePath, SchemaPath)
            Dim requested As RequestingImportedPurlinSettingsEventArgs = Nothing
            ' The handler keeps the arguments but leaves Handled unset, which makes CopyToProject
            ' report a cancelled import.
            AddHandler transfer.RequestingImportedPurlinSettings, Sub(sender, e) requested = e
            Dim prj As New Project()
            Assert.Equal("Import Cancelled", transfer.CopyToProject(prj))
            Assert.Equal(200, requested.ImportedPurlinsDeflectionLimit_Downward)
            Assert.Equal(125, requested.ImportedPurlinsDeflectionLimit_Upward)
            ' Bays of 6000 pass the 5000 minimum, so P3xx sections are offered.
            Assert.True(requested.IncludeP3xxSections)
            ' Single-bay purlins without sleeves, and the deepest section under the 211 roof
            ' sheeting dimension.
            Assert.Equal(BayPurlin.SystemTypes.SingleSpanLengths, requested.ImportedPurlinsSystemType)
            Assert.Equal(205, requested.RestrictToSectionDepth)
            Assert.False(requested.RestraintOnly)
            ' After the cancel the first bay is still there but has no purlins.
            Assert.Empty(prj.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AlongTheBuildingBays(0).BayPurlins)
        Finally
            ' Restored in Finally, so a failed assertion cannot leave changed settings for later
            ' tests.
            ApplicationSettings.SharedInstance("DeflectionLimit_Downward").Value = "180"
            ApplicationSettings.SharedInstance("DeflectionLimit_Upward").Value = "150"
            ApplicationSettings.SharedInstance("MinimumSpanForP3xxSections_mm").Value = "6100"
        End Try
    End Sub

End Class
