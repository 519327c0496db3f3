''' <summary>
''' The purlin dialogs the explorer opens: the imported purlin settings asked for during an import,
''' and the purlin properties of the purlin selected in the tree or the plan view.
''' </summary>
Public Class DialogTests

    <Fact>
    Public Sub ImportedPurlinSettingsReturnsTheChoicesMade()
        ImportSections()
        Dim dialog As New ImportedPurlinSettings()
        Dim layoutOfferedAtFirst As Boolean = True
        Dim result As DialogResult = Drive(Function() dialog.ShowDialog(Nothing, BayPurlin.SystemTypes.DoubleSpanSleeved, False, BayPurlin.DistanceFromTypes.ApexToEavesOnSlope,
                                                                        180, 150, True, True, 235, True, False),
            Sub()
                ' The layout can be overridden only by a system of the other span kind, and
                ' overriding it forces the sections to be overridden too.
                layoutOfferedAtFirst = Find(Of CheckBox)(dialog, "chkOverrideImportedLayout").Enabled
                Type(dialog, "cboSystemType", "Single Span Sleeved")
                Find(Of CheckBox)(dialog, "chkOverrideImportedLayout").Checked = True
                Type(dialog, "cboPurlinDistanceFrom", "Eaves to Apex")
                Type(dialog, "txtDeflectionLimit_Downward", "200")
                Click(dialog, "btnOK")
            End Sub)

        Assert.Equal(DialogResult.OK, result)
        Assert.False(layoutOfferedAtFirst)
        Assert.Equal(BayPurlin.SystemTypes.SingleSpanSleeved, dialog.ImportedPurlinsSystemType)
        Assert.True(dialog.OverrideImportedPurlinLayout)
        Assert.True(dialog.OverrideImportedPurlinSections)
        Assert.Equal(BayPurlin.DistanceFromTypes.EavesToApexOnSlope, dialog.ImportedPurlinsPositionFrom)
        Assert.Equal(200, dialog.ImportedPurlinsDeflectionLimit_Downward)
        Assert.Equal(235, dialog.RestrictToSectionDepth)
    End Sub

    <Fact>
    Public Sub PurlinPropertiesShowTheSelectedPurlin()
        ImportSections()
        NewBuilding()
        Dim owner As New Form()
        owner.Show()
        Dim bays As Bays = FirstBays()
        Dim form As New BayPurlinPropertiesForm()
        form.Show(owner, bays(0).BayPurlins(0))
        Application.DoEvents()
        Dim grid As PropertyGrid = Find(Of PropertyGrid)(form, "BayPurlinPropertyGrid")
        Assert.Same(bays(0).BayPurlins(0), CType(grid.SelectedObject, BayPurlinUIAdaptor).BayPurlin)
        Assert.Equal("Purlin Properties [Bay 1, Purlin Run 1]", form.Text)

        ' A purlin picked elsewhere while the form is open takes its place.
        Dim other As BayPurlin = bays.AddPurlinRun(bays(2).BayPurlins, BayPurlin.SystemTypes.SingleSpanSleeved, 1, BayPurlin.SpanTypes.SingleSpan, BayPurlin.BayPositions.LeftHand,
                                                   BayPurlin.DistanceFromTypes.EavesToApexOnSlope, 3000, True, 235, 180, 150, False)
        form.SelectedBayPurlin = other
        Assert.Same(other, CType(grid.SelectedObject, BayPurlinUIAdaptor).BayPurlin)
        Assert.StartsWith("Purlin Properties [Bay 3,", form.Text)

        ' Its first activation moves the grid's splitter where the grid lets it (not under Mono).
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, New Object() {EventArgs.Empty})
        Assert.True(form.Visible)
        owner.Close()
    End Sub

    <Fact>
    Public Sub AddPurlinRunAddsTheRunChosenToTheProject()
        If Not InOwnProcess(GetType(DialogTests)) Then Return
        ' The main window on the building, with its tree and its bay purlins grid showing bay 2,
        ' which the dialog updates.
        Dim explorer As New ProjectExplorer()
        NewBuilding()
        Dim hidden As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        GetType(ProjectExplorer).GetMethod("ProjectChanged", hidden).Invoke(explorer, New Object() {True})
        Dim bays As Bays = FirstBays()
        Dim grid As BayPurlinsGrid = CType(GetType(ProjectExplorer).GetProperty("_bayPurlinsGridForm", hidden).GetValue(explorer), BayPurlinsGrid)
        Dim host As New Form()
        host.Show()
        grid.Show(host)
        grid.SelectedBayPurlins = bays(1).BayPurlins
        Dim dialog As New AddPurlinRun()
        Dim spansOffered As Integer
        Dim startSpanLocked As Boolean
        Dim result As DialogResult = Drive(Function() dialog.ShowDialog(explorer, False, bays(1).BayPurlins, Nothing, explorer),
            Sub()
                ' From bay 2 of four the run can span up to three bays.
                spansOffered = Find(Of ComboBox)(dialog, "cboBaySpans").Items.Count
                Type(dialog, "cboSystemType", "Single Span Sleeved")
                startSpanLocked = Not Find(Of ComboBox)(dialog, "cboStartBaySpanType").Enabled
                Find(Of ComboBox)(dialog, "cboBaySpans").SelectedIndex = 1
                Type(dialog, "cboSectionDepth", "235")
                Type(dialog, "txtDistance_mm", "3000")
                Click(dialog, "btnOK")
            End Sub,
            Sub() Click(dialog, "btnCancel"))

        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(3, spansOffered)
        Assert.True(startSpanLocked)
        Dim run As BayPurlin = dialog.StartBayPurlin
        Assert.Same(run, bays(1).BayPurlins(0))
        Assert.Equal(BayPurlin.SystemTypes.SingleSpanSleeved, run.SystemType)
        Assert.Equal(2, run.NumberOfBaySpans)
        Assert.Equal(3000.0, run.DistanceFrom_mm, 6)
        Assert.Equal(235, run.RestrictToSectionDepth)
        host.Close()
    End Sub

End Class
