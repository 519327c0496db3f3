#Region "Imports"

Imports Evriria.Windows.Forms
Imports Evriria.Configuration

Imports Evriria.Solrorel.Sections
Imports Evriria.Solrorel.Sections.SectionViewControls
Imports Evriria.Solrorel.Design.Reports
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Links.Fastrak

Imports Evriria.Drawing
Imports Evriria.Solrorel.Design.Controls.GraphicObjects

#End Region 'Imports 

''' <summary>
''' The main window: a tree of project topics, a panel for the snow case and bay purlin grids
''' beside it, and a tab control below holding plan, along and across views of the roof. The
''' current project lives in Project.SharedInstance. New, open and import each replace that
''' project and then call ProjectChanged, which rebuilds the tree and the views. Selection is
''' kept in step in both directions. A tree selection highlights and selects graphics in the
''' three views. A selection in a view or a grid selects the matching tree node, found through
''' the item object each node carries.
''' </summary>
Public Class ProjectExplorer
   Inherits ExplorerFormBase

#Region "Event Handlers"

   ''' <summary>
   ''' The view forms are declared WithEvents so their selection, highlight, move and mouse events
   ''' reach the handlers below. InitializeTabControl creates them, and Form_Loaded places them
   ''' into the tab pages.
   ''' </summary>
   Private WithEvents _planViewForm As PlanView
   Private WithEvents _alongViewForm As AlongView
   Private WithEvents _acrossViewForm As AcrossView
   
   ''' <summary>
   ''' The wizard pages are held once and reused. NewProject passes the first nine to the wizard,
   ''' and the tree nodes carry the same instances, so Edit opens the page already bound to that
   ''' topic. All of them are created in Form_Loaded, so they are Nothing until the form is first
   ''' activated.
   ''' </summary>
   Private _projectDetailsPage As BuildingProjectWizardPage1
   Private _buildingDimensionsPage As BuildingProjectWizardPage2
   Private _bayDimensionsPage As BuildingProjectWizardPage3
   Private _loadCombinationsPage As BuildingProjectWizardPage4
   Private _siteDetailsPage As BuildingProjectWizardPage5
   Private _dynamicWindPressuresPage As BuildingProjectWizardPage6
   Private _externalWindPressureCoefficientsPage As BuildingProjectWizardPage7
   Private _internalWindPressureCoefficientsPage As BuildingProjectWizardPage8
   Private _overallAppliedWindLoadsPage As BuildingProjectWizardPage9
   ''' <summary>
   ''' One snow load case page is shared by every "Case n" node; the case it shows is chosen by
   ''' setting its CaseNumber just before it is displayed.
   ''' </summary>
   Private _snowLoadCasePage As SnowLoadCasePage
   ''' <summary>
   ''' These grids are shown inside pnl when a bay, purlin or snow node is selected. They are
   ''' created once in FormInitialization and pointed at a new collection by setting their
   ''' selected-collection properties.
   ''' </summary>
   Private WithEvents _bayPurlinsGridForm As BayPurlinsGrid
   Private WithEvents _snowLoadCasesGridForm As SnowLoadCasesGrid
   ''' <summary>
   ''' The last purlin properties form opened from the "Purlin Properties" menu item; it is kept so
   ''' a purlin picked in the plan view can be pushed into it while it is visible.
   ''' </summary>
   Private WithEvents _bayPurlinPropertiesForm As BayPurlinPropertiesForm

#End Region 'Event Handlers

#Region "Constants"

   ''' <summary>
   ''' The full scale of the status bar progress bar; progress values reported through
   ''' Project_StatusUpdate are taken on a 0 to 1000 scale.
   ''' </summary>
   Private Const _statusMaximum As Integer = 1000
   ''' <summary>
   ''' The window caption text; ProjectChanged puts the project file name, or "New Project", in
   ''' front of it.
   ''' </summary>
   Private Const APPLICATION_NAME As String = "Multibeam Design Software - Whole Roof Design"
   
   ''' <summary>
   ''' A per-user settings file beside the executable, built from the process name and the Windows
   ''' user name. For a process "Roof" run by user "u1" from "C:\App", the path is
   ''' "C:\App\Roof.exe.config.u1". It is read in FormInitialization and written back when the form
   ''' closes.
   ''' </summary>
   Private _userSettingsPath As String = Application.StartupPath & "\" & Process.GetCurrentProcess().ProcessName & _
                                         ".exe" & ".config." & Environment.UserName

   ''' <summary>
   ''' Each value is a button's position in tbr.Buttons, separators included, so the order here
   ''' must match the order in which InitializeToolbar adds buttons. For example, PrintDrawing is
   ''' 10 because seven buttons and three separators come before it. Adding a button means
   ''' inserting it in both places at the same position.
   ''' </summary>
   Private Enum ToolBarButtons
     NewProject
     OpenProject
     SaveProject
     Separator1
     ImportProject
     ExportProject
     Separator2
     Print
     PrintPreview
     Separator3
     PrintDrawing
     PreviewDrawing
     ExportDrawing
     Separator4
     PrinterSetup
     Separator5
     OutputToWord
     OutputToWordDocument
     Separator6
     DesignOptimisation
     DesignCalculations
   End Enum

   ''' <summary>
   ''' The positions of the view pages in the tab control, matching the order in which
   ''' InitializeTabControl adds them. They are compared with tab.SelectedIndex to decide which
   ''' view to refresh.
   ''' </summary>
   Private Enum TabPages
       PlanView
       AlongView
       AcrossView
   End Enum

#End Region 'Constants

#Region "Data Fields"

   Private _sections As Evriria.Solrorel.Sections.Sections
   Private _reportOutput As Evriria.Reporting.ReportOutput
   ''' <summary>
   ''' Stays False until FormInitialization has finished; tab_SelectedIndexChanged ignores every
   ''' event while it is False.
   ''' </summary>
   Private _constructorExecuted As Boolean = False
   ''' <summary>
   ''' UpdatePurlins sets this while it rebuilds a frame's subtree, so tvw_AfterSelect does nothing
   ''' while nodes are cleared and added again.
   ''' </summary>
   Private _skipTreeviewEvent_AfterSelect As Boolean = False

   ''' <summary>
   ''' When True, opening or importing a project, and moving purlins or snow drifts, run the design
   ''' calculations straight away; when False, the design is only marked dirty. The value is loaded
   ''' from and saved to the user settings, and the "Automatic Calculations" menu item toggles it.
   ''' </summary>
   Private _automaticDesignCalculations As Boolean = False

   ''' <summary>
   ''' The tab pages that host the plan, along and across views, in that order.
   ''' </summary>
   Private _tabPage1 As TabPage
   Private _tabPage2 As TabPage
   Private _tabPage3 As TabPage
   
   ''' <summary>
   ''' The recent project list, stored beside the executable. Each open or save adds a header and
   ''' writes the list, and the Open button's drop-down menu is built from it.
   ''' </summary>
   Private _projectsPath As String = Application.StartupPath & "\" & "Projects.xml"
   Private _projects As Evriria.Solrorel.Design.Projects.Projects

   ''' <summary>
   ''' The recent exchange-file list, plus the schema path passed with every exchange-file import.
   ''' The Import button's drop-down menu is built from the list.
   ''' </summary>
   Private _portalTransfersPath As String = Application.StartupPath & "\" & "PortalTransfers.xml"
   Private _transferSchemaPath As String = Application.StartupPath & "\" & "PortalTransfer.xsd"
   Private _portalTransfers As PortalTransfers

   ''' <summary>
   ''' The shared exchange-file handler, taken from PortalTransfer.SharedInstance. It is declared
   ''' WithEvents so its progress events drive the status bar and its settings request opens the
   ''' imported purlin settings dialog.
   ''' </summary>
   Private WithEvents _portalTransfer As PortalTransfer

   ''' <summary>
   ''' Report objects created once and attached to tree nodes. ReportFromTreeViewTag sets each
   ''' one's Project just before use, so the shared project is assigned afresh each time a report
   ''' is printed.
   ''' </summary>
   Private _buildingReport As BuildingReport
   Private _bayReport As BayReport
   Private _loadReport As LoadReport
   Private _siteReport As SiteReport
   Private _windLoadReports As WindLoadReports
   Private _dynamicWindPressuresReport As DynamicWindPressuresReport
   Private _externalWindPressureCoefficientsReport As ExternalWindPressureCoEfficientsReport
   Private _internalWindPressureCoefficientsReport As InternalWindPressureCoEfficientsReport
   Private _overallAppliedWindLoadsReport As OverallAppliedWindLoadsReport
   Private _snowReport As SnowReport
   Private _purlinReport As PurlinReport

   ''' <summary>
   ''' The plan view drawing report, used by the Print Drawing and Preview Drawing commands
   ''' whatever tree node is selected.
   ''' </summary>
   Private _planViewDrawingReport As PlanViewDrawingReport

#End Region 'Data Fields

#Region "Constructor"

   ''' <summary>
   ''' InitializeComponent must run first because FormInitialization sizes tab and tvw, which are
   ''' only set up once it has run.
   ''' </summary>
   Public Sub New()
		
     'This call is required by the Windows Form Designer.
     InitializeComponent()

     'Add any initialization after the InitializeComponent() call
     FormInitialization()

   End Sub
#End Region 'Constructor

#Region "Public Interface"

   ''' <summary>
   ''' Public access to the automatic-calculation flag; the value reaches the user settings file
   ''' only when the form closes.
   ''' </summary>
   Public Property AutomaticDesignCalculations() As Boolean
       Get
           Return Me._automaticDesignCalculations
       End Get
       Set(ByVal value As Boolean)
           Me._automaticDesignCalculations = value
       End Set
   End Property

   ''' <summary>
   ''' Shows the nine-page project wizard on a fresh project with default load factors and
   ''' combinations. It returns False when the wizard is cancelled, and in that case the previous
   ''' project is put back. Form_Loaded closes the application when the first call returns False.
   ''' </summary>
   Private Function NewProject() As Boolean
	
     ' The previous project is kept so a cancelled wizard can restore it. A fresh project is
     ' installed in Project.SharedInstance before the wizard is shown.
     Dim previousProject As Project = Project.SharedInstance
     Project.SharedInstance = New Project()
     RemoveHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
     RemoveHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged
     AddHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
     AddHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged

     Project.SharedInstance.LoadFactors.SetDefaults()
     Project.SharedInstance.LoadCombinations.SetDefaults()
		
     ' The wizard shows the pages in this array order.
     Dim pages(8) As WizardPageFormBase
     pages(0) = _projectDetailsPage
     pages(1) = _buildingDimensionsPage
     pages(2) = _bayDimensionsPage
     pages(3) = _loadCombinationsPage
     pages(4) = _siteDetailsPage
     pages(5) = _dynamicWindPressuresPage
     pages(6) = _externalWindPressureCoefficientsPage
     pages(7) = _internalWindPressureCoefficientsPage
     pages(8) = _overallAppliedWindLoadsPage
		
     Dim cancelled As Boolean = False
		
     Dim wizard As WizardContainer = New WizardContainer()
     ' After a cancel, the handlers are attached again once the previous project is restored, as
     ' after every change of shared instance in this class.
     If wizard.ShowDialog(Me, pages) = DialogResult.Cancel Then
       Project.SharedInstance = previousProject
       RemoveHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
       RemoveHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged
       AddHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
       AddHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged

       cancelled = True
     Else
       Me.Select()
     End If
		
     ' ProjectChanged is called in both branches, so after a cancel the tree and views are
     ' rebuilt for the restored project.
     ProjectChanged(True)

     Return Not cancelled

   End Function

   ''' <summary>
   ''' The menu is rebuilt each time the Open button's drop-down arrow is pressed, so it always
   ''' lists the current recent projects. Each item's caption is the full path, which
   ''' OpenProjectToolBarButtonContextMenu_Click passes straight to OpenProject.
   ''' </summary>
   Private Sub InitializeOpenProjectToolBarButtonContextMenu()
 
	Dim cm As ContextMenu = New ContextMenu()
	Dim i As Integer
	For i = 0 To _projects.Count - 1
		Dim mi As MenuItem
		mi = cm.MenuItems.Add(_projects.ProjectPath(i))
		AddHandler mi.Click, AddressOf OpenProjectToolBarButtonContextMenu_Click
	Next
	tbr.Buttons(ToolBarButtons.OpenProject).DropDownMenu = cm
       Return
 
   End Sub

   Private Sub OpenProjectToolBarButtonContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
 
     OpenProject(CType(sender, MenuItem).Text)
 
   End Sub

   ''' <summary>
   ''' Loads the project at the given path and records it in the recent list. It then recomputes
   ''' derived data in a fixed sequence: frames, general bays and bay supports, then dynamic
   ''' pressures, external and internal coefficients, and overall applied wind loads. ImportProject
   ''' runs the same sequence, so keep the two in step. The views are rebuilt before the design
   ''' calculations run, so the calculations update graphics that already exist.
   ''' </summary>
   Private Sub OpenProject(ByVal projectPath As String)

     ' Project.Load supplies the new shared project; the Project event handlers are attached
     ' straight after, as in NewProject and ImportProject.
     Project.SharedInstance = Project.Load(projectPath)
     RemoveHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
     RemoveHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged
     AddHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
     AddHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged

     Dim header As ProjectHeader = New ProjectHeader()
     With header
       .ProjectPath = projectPath
       .JobNumber = Project.SharedInstance.JobNumber
       .Title = Project.SharedInstance.Title
       .Structure = Project.SharedInstance.Structure
       .Engineer = Project.SharedInstance.Engineer
       .Client = Project.SharedInstance.Client
       .Notes = Project.SharedInstance.Notes
       .Created = Project.SharedInstance.Created
       .LastModified = Project.SharedInstance.LastModified
     End With

     ' The header copies the project's descriptive fields, so the recent list can be saved
     ' without the full project.
     _projects.Add(header)
     _projects.Save(_projectsPath)

     System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

     Project.SharedInstance.BuildingDimensions.UpdateFrames()
     Project.SharedInstance.BuildingDimensions.UpdateAndDuplicateGeneralBays()
     Project.SharedInstance.BuildingDimensions.UpdateBaySupports()
     Project.SharedInstance.DynamicPressures.Calculate()
     Project.SharedInstance.ExternalPressureCoefficients.Calculate()
     Project.SharedInstance.InternalPressureCoefficients.Calculate()
     Project.SharedInstance.OverallAppliedWindLoads.Calculate()

     ProjectChanged(True)

     ' With automatic calculations off, the loaded design is marked dirty, which enables the
     ' Design Calculations button through Project_IsDesignDirtyChanged.
     If _automaticDesignCalculations Then
       DesignCalculations()
     Else
       Project.SharedInstance.IsDesignDirty = True
     End If

     System.Windows.Forms.Cursor.Current = Cursors.Default

   End Sub

   ''' <summary>
   ''' Shows an open dialog that starts in the current project's folder. If the stored path gives
   ''' no usable directory and GetDirectoryName throws, the initial directory is left empty
   ''' instead.
   ''' </summary>
   Private Sub OpenProject()

     Dim openDialog As OpenFileDialog = New OpenFileDialog()

     With openDialog
       .InitialDirectory = Application.StartupPath
       If Not Project.SharedInstance Is Nothing Then
         If Project.SharedInstance.ProjectPath.Length <> 0 Then
           Try
             .InitialDirectory = System.IO.Path.GetDirectoryName(Project.SharedInstance.ProjectPath)
           Catch ex As Exception
             .InitialDirectory = ""
           End Try
         End If
         .FileName = Project.SharedInstance.ProjectPath
       End If
       .Title = "Open Project"
       .Filter = "Toolkit Project (*.tkp)|*.tkp|All Files|*.*"
       If .ShowDialog() = DialogResult.OK Then
         ' Refresh repaints the form after the dialog closes, before the project is loaded.
         Refresh()
         OpenProject(.FileName)
       End If
     End With

   End Sub

   ''' <summary>
   ''' An empty path asks for a file name; a non-empty path saves straight to it. If the user
   ''' cancels the dialog, the path stays empty and nothing is saved. A successful save records the
   ''' project in the recent list and calls ProjectChanged(False), which rebuilds the tree and
   ''' views with isNewDesign False.
   ''' </summary>
   Private Sub SaveProject(ByVal projectPath As String)

     If projectPath.Length = 0 Then
       Dim saveDialog As SaveFileDialog = New SaveFileDialog()

       With saveDialog
         If Project.SharedInstance.ProjectPath.Length = 0 Then
           .InitialDirectory = Application.StartupPath
         Else
           Try
             .InitialDirectory = System.IO.Path.GetDirectoryName(Project.SharedInstance.ProjectPath)
           Catch ex As Exception
             .InitialDirectory = ""
           End Try
         End If
         .FileName = Project.SharedInstance.ProjectPath
         .Title = "Save Project"
         .Filter = "Toolkit Project (*.tkp)|*.tkp|All Files|*.*"
         If .ShowDialog() = DialogResult.OK Then
           Refresh()
           projectPath = .FileName
         End If
       End With
     End If

     If projectPath.Length <> 0 Then

       Project.SharedInstance.Save(projectPath)

       Dim header As ProjectHeader = New ProjectHeader()
       With header
         .ProjectPath = projectPath
         .JobNumber = Project.SharedInstance.JobNumber
         .Title = Project.SharedInstance.Title
         .Structure = Project.SharedInstance.Structure
         .Engineer = Project.SharedInstance.Engineer
         .Client = Project.SharedInstance.Client
         .Notes = Project.SharedInstance.Notes
         .Created = Project.SharedInstance.Created
         .LastModified = Project.SharedInstance.LastModified
       End With

       _projects.Add(header)
       _projects.Save(_projectsPath)
       ProjectChanged(False)
       
     End If
	
   End Sub

   ''' <summary>
   ''' Save As: always shows the dialog. The Save button's drop-down arrow uses it.
   ''' </summary>
   Private Sub SaveProject()
       SaveProject("")
   End Sub

   ''' <summary>
   ''' Works like the Open drop-down, but lists recent exchange files and sends a click to
   ''' ImportProject.
   ''' </summary>
   Private Sub InitializeImportProjectToolBarButtonContextMenu()

     Dim cm As ContextMenu = New ContextMenu()
     Dim i As Integer
     For i = 0 To _portalTransfers.Count - 1
       Dim mi As MenuItem
       mi = cm.MenuItems.Add(_portalTransfers.PortalTransferPath(i))
       AddHandler mi.Click, AddressOf ImportProjectToolBarButtonContextMenu_Click
     Next
     tbr.Buttons(ToolBarButtons.ImportProject).DropDownMenu = cm
     Return

   End Sub

   Private Sub ImportProjectToolBarButtonContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

     ImportProject(CType(sender, MenuItem).Text)

   End Sub

   ''' <summary>
   ''' Imports an exchange file into a fresh project. Import returning False is reported to the
   ''' user as a missing file. On success, the transfer is recorded in the recent list, a new
   ''' project with default load factors and combinations replaces the shared one, and
   ''' CopyToProject fills it. An empty message means success; "Import Cancelled" is dropped
   ''' without a message, and any other text is shown to the user.
   ''' </summary>
   Private Sub ImportProject(ByVal portalTransferPath As String)

     If _portalTransfer.Import(portalTransferPath, _transferSchemaPath) Then

       Dim message As String

       Dim header As ProjectHeader = New ProjectHeader()
       _portalTransfer.CopyToProjectHeader(header)
       _portalTransfers.Add(header)
       _portalTransfers.Save(_portalTransfersPath)

       Dim previousProject As Project = Project.SharedInstance
       Project.SharedInstance = New Project()
       RemoveHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
       RemoveHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged
       AddHandler Project.StatusUpdate, AddressOf Project_StatusUpdate
       AddHandler Project.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged

       Project.SharedInstance.LoadFactors.SetDefaults()
       Project.SharedInstance.LoadCombinations.SetDefaults()

       message = _portalTransfer.CopyToProject(Project.SharedInstance)
       If message.Length <> 0 Then
         Project.SharedInstance = previousProject
         If message <> "Import Cancelled" Then
           MessageBox.Show(message)
         End If
       Else
         ' The same derived-data sequence as OpenProject, in the same order.
         Cursor.Current = Cursors.WaitCursor

         Project.SharedInstance.BuildingDimensions.UpdateFrames()
         Project.SharedInstance.BuildingDimensions.UpdateAndDuplicateGeneralBays()
         Project.SharedInstance.BuildingDimensions.UpdateBaySupports()
         Project.SharedInstance.DynamicPressures.Calculate()
         Project.SharedInstance.ExternalPressureCoefficients.Calculate()
         Project.SharedInstance.InternalPressureCoefficients.Calculate()
         Project.SharedInstance.OverallAppliedWindLoads.Calculate()

         ProjectChanged(True)

         If _automaticDesignCalculations Then
           DesignCalculations()
         Else
           Project.SharedInstance.IsDesignDirty = True
         End If

         Cursor.Current = Cursors.Default

       End If
     Else
       MessageBox.Show("Cannot proceed - the selected import file is missing")
     End If

   End Sub

   ''' <summary>
   ''' Shows an open dialog for exchange files. Its starting folder comes from the project's
   ''' PortalTransferPath, but that folder is used only when the project also has a ProjectPath.
   ''' </summary>
   Private Sub ImportProject()

     Dim openDialog As OpenFileDialog = New OpenFileDialog()

     With openDialog
       .InitialDirectory = Application.StartupPath
       If Not Project.SharedInstance Is Nothing Then
         If Project.SharedInstance.ProjectPath.Length <> 0 Then
           Try
             .InitialDirectory = System.IO.Path.GetDirectoryName(Project.SharedInstance.PortalTransferPath)
           Catch ex As Exception
             .InitialDirectory = ""
           End Try
         End If
         .FileName = Project.SharedInstance.PortalTransferPath
       End If
       .Title = "Import Project"
       .Filter = "XML Document (*.xml)|*.xml|All Files|*.*"
       If .ShowDialog() = DialogResult.OK Then
         Refresh()
         ImportProject(.FileName)
       End If
     End With

   End Sub

   ''' <summary>
   ''' Handles the transfer's RequestingImportedPurlinSettings event. The dialog starts from the
   ''' values in e. Only when it returns OK are the edited values written back and Handled set;
   ''' otherwise e is left untouched.
   ''' </summary>
   Private Sub _portalTransfer_RequestingImportedPurlinSettings(ByVal sender As Object, ByVal e As RequestingImportedPurlinSettingsEventArgs) Handles _portalTransfer.RequestingImportedPurlinSettings

     With New ImportedPurlinSettings

       Select Case .ShowDialog(Me, e.ImportedPurlinsSystemType, e.OverrideImportedPurlinLayout, e.ImportedPurlinsPositionFrom, _
                               e.ImportedPurlinsDeflectionLimit_Downward, e.ImportedPurlinsDeflectionLimit_Upward, _
                               e.OverrideImportedPurlinSections, e.RestrictSectionSelection, e.RestrictToSectionDepth, _
                               e.IncludeP3xxSections, e.RestraintOnly)

         Case DialogResult.OK
           e.ImportedPurlinsSystemType = .ImportedPurlinsSystemType
           e.OverrideImportedPurlinLayout = .OverrideImportedPurlinLayout
           e.ImportedPurlinsPositionFrom = .ImportedPurlinsPositionFrom
           e.ImportedPurlinsDeflectionLimit_Downward = .ImportedPurlinsDeflectionLimit_Downward
           e.ImportedPurlinsDeflectionLimit_Upward = .ImportedPurlinsDeflectionLimit_Upward
           e.OverrideImportedPurlinSections = .OverrideImportedPurlinSections
           e.RestrictSectionSelection = .RestrictSectionSelection
           e.RestrictToSectionDepth = .RestrictToSectionDepth
           e.Handled = True
       End Select

     End With

   End Sub

   ''' <summary>
   ''' Writes the project back out as an exchange file, built on top of the exchange file the
   ''' project was imported from. That source file must exist; if it does not, the user is asked to
   ''' locate it. The source is imported again, the project data is copied over it with a generator
   ''' string carrying the application version, and the result is written to the target path. The
   ''' target then becomes the project's PortalTransferPath.
   ''' </summary>
   Private Sub ExportProject(ByVal portalTransferPath As String)

     ' An empty target asks for a file name; a cancelled dialog leaves it empty and nothing
     ' further happens.
     If portalTransferPath.Length = 0 Then
       Dim saveDialog As SaveFileDialog = New SaveFileDialog()

       With saveDialog
         If Project.SharedInstance.ProjectPath.Length = 0 Then
           .InitialDirectory = Application.StartupPath
         Else
           Try
             .InitialDirectory = System.IO.Path.GetDirectoryName(Project.SharedInstance.PortalTransferPath)
           Catch ex As Exception
             .InitialDirectory = ""
           End Try
         End If
         .FileName = Project.SharedInstance.PortalTransferPath
         .Title = "Export Project"
         .Filter = "XML Document (*.xml)|*.xml|All Files|*.*"
         If .ShowDialog() = DialogResult.OK Then
           Refresh()
           portalTransferPath = .FileName
         End If
       End With
     End If

     If portalTransferPath.Length <> 0 Then

       ' This checks the file the project was based on, not the export target chosen above.
       Dim portalTransferExists As Boolean = System.IO.File.Exists(Project.SharedInstance.PortalTransferPath)
       If Not portalTransferExists Then
         Dim openDialog As OpenFileDialog = New OpenFileDialog()

         With openDialog
           .InitialDirectory = Application.StartupPath
           If Not Project.SharedInstance Is Nothing Then
             If Project.SharedInstance.ProjectPath.Length <> 0 Then
               Try
                 .InitialDirectory = System.IO.Path.GetDirectoryName(Project.SharedInstance.PortalTransferPath)
               Catch ex As Exception
                 .InitialDirectory = ""
               End Try
             End If
             .FileName = Project.SharedInstance.PortalTransferPath
           End If
           .Title = "Please select the XML file this Project is based upon"
           .Filter = "XML Document (*.xml)|*.xml|All Files|*.*"
           If .ShowDialog() = DialogResult.OK Then
             Refresh()
             Project.SharedInstance.PortalTransferPath = .FileName
             portalTransferExists = True
           End If
         End With
       End If

       ' If the user also cancels the locate dialog, portalTransferExists stays False and the
       ' export stops without a message.
       If portalTransferExists Then
         If _portalTransfer.Import(Project.SharedInstance.PortalTransferPath, _transferSchemaPath) Then
           _portalTransfer.CopyFromProject(Project.SharedInstance, "Multibeam Design Software - Whole Roof Design Ver. " & Application.ProductVersion)
           Try
             _portalTransfer.Export(portalTransferPath)
           Catch ex As Exception
             MessageBox.Show(ex.Message)
             Exit Sub
           End Try
           
           Dim header As ProjectHeader = New ProjectHeader()
           _portalTransfer.CopyToProjectHeader(header)
           _portalTransfers.Add(header)
           _portalTransfers.Save(_portalTransfersPath)

           Project.SharedInstance.PortalTransferPath = portalTransferPath
         Else
           MessageBox.Show("Cannot proceed - the selected import file is missing")
         End If
       End If

     End If
		
   End Sub

   Private Sub ExportProject()
     ExportProject("")
   End Sub

   ''' <summary>
   ''' These commands reuse the context menu handler by passing a menu item whose caption names the
   ''' command. The caption strings are the contract between them: renaming a caption in
   ''' TreeViewContextMenu_Click breaks these callers.
   ''' </summary>
   Private Sub Print()
     TreeViewContextMenu_Click(New MenuItem("Print"), New EventArgs)
   End Sub

   Private Sub PrintPreview()
     TreeViewContextMenu_Click(New MenuItem("Print Preview"), New EventArgs)
   End Sub

   Private Sub PrintDrawing()
     TreeViewContextMenu_Click(New MenuItem("Print Drawing"), New EventArgs)
   End Sub

   Private Sub PreviewDrawing()
     TreeViewContextMenu_Click(New MenuItem("Preview Drawing"), New EventArgs)
   End Sub

   Private Sub ExportDrawing()
     TreeViewContextMenu_Click(New MenuItem("Export Drawing"), New EventArgs)
   End Sub

   ''' <summary>
   ''' Opens printer setup for the report of the selected node. The node's tag is stored in the
   ''' form's own Tag property, and the report is resolved from that. With no node selected,
   ''' whatever value Tag already holds is used. After setup, both print tooltips show the chosen
   ''' printer name.
   ''' </summary>
   Private Sub PrinterSetup()

       Dim currentNode As TreeNode = tvw.SelectedNode
       If Not currentNode Is Nothing Then Tag = currentNode.Tag

       With _reportOutput
           .Report = ReportFromTreeViewTag(Tag)
           If Not .Report Is Nothing Then
               .Setup()
               tbr.Buttons(ToolBarButtons.Print).ToolTipText = "Print (Ctrl+P) [" & .SelectedPrinterName & "]"
               tbr.Buttons(ToolBarButtons.PrintDrawing).ToolTipText = "Print Drawing [" & .SelectedPrinterName & "]"
           End If
       End With

   End Sub

   Private Sub OutputToWord()
     TreeViewContextMenu_Click(New MenuItem("Output to Word"), New EventArgs)
   End Sub

   Private Sub OutputToWordDocument()
     TreeViewContextMenu_Click(New MenuItem("Output to Word Document"), New EventArgs)
   End Sub

   ''' <summary>
   ''' Runs the project's purlin update with its argument set to True, with the form disabled so no
   ''' other command can start in the meantime. Clearing IsDesignDirty afterwards disables the
   ''' Design Calculations button through Project_IsDesignDirtyChanged.
   ''' </summary>
   Public Sub DesignOptimisation()

     Cursor.Current = Cursors.WaitCursor
     Me.Enabled = False

     Project.SharedInstance.UpdateBayPurlins(True)

     Me.Enabled = True
     UpdateBayPurlinGraphics()

     Project.SharedInstance.IsDesignDirty = False

     Cursor.Current = Cursors.Default

   End Sub

   ''' <summary>
   ''' The same as DesignOptimisation, but it calls UpdateBayPurlins without the argument. Both end
   ''' by redrawing every purlin graphic from the updated sections.
   ''' </summary>
   Public Sub DesignCalculations()

     Cursor.Current = Cursors.WaitCursor
     Me.Enabled = False

     Project.SharedInstance.UpdateBayPurlins()

     Me.Enabled = True
     UpdateBayPurlinGraphics()

     Project.SharedInstance.IsDesignDirty = False

     Cursor.Current = Cursors.Default

   End Sub

#End Region 'Public Interface

#Region "ReportFromTreeViewTag"

   ''' <summary>
   ''' Returns the report attached to a tree node's ToolkitOption, with Project set to the shared
   ''' project. The tag must be a ToolkitOption or the cast throws. Snow reports also need a case
   ''' number: it comes from the node's SnowLoadCase, or is 0 for nodes without one, such as "Snow
   ''' Loads" and "Add a New Snow Load Case". Type checks here and throughout compare full type
   ''' names as strings, so renaming or moving a class stops them matching.
   ''' </summary>
   Private Function ReportFromTreeViewTag(ByVal treeViewTag As Object) As Evriria.Reporting.IReport

     Dim treeReport As ReportBase = CType(treeViewTag, ToolkitOption).Report
     If Not treeReport Is Nothing Then

       treeReport.Project = Project.SharedInstance

       If treeReport.GetType().ToString() = "Evriria.Solrorel.Design.Reports.SnowReport" Then

         Dim caseObject As Object = CType(treeViewTag, ToolkitOption).ItemObject
         Dim caseNumber As Integer
         If caseObject Is Nothing Then
           caseNumber = 0
         Else
           caseNumber = CType(caseObject, SnowLoadCase).CaseNumber
         End If
         CType(treeReport, SnowReport).CaseNumber = caseNumber

       End If

     End If

     Return treeReport

   End Function

#End Region 'ReportFromTreeViewTag

#Region "Toolbar"

   ''' <summary>
   ''' Adds the 21 toolbar buttons in ToolBarButtons order, and each ImageIndex equals the button's
   ''' position. The report output is created first because the print tooltips read its selected
   ''' printer name. Save, Export, the print and output buttons, and Design Calculations start
   ''' disabled. ProjectChanged, tvw_AfterSelect and Project_IsDesignDirtyChanged enable them.
   ''' </summary>
   Protected Overrides Sub InitializeToolbar()

     _reportOutput = New Evriria.Reporting.ReportOutput()

     Dim newButton As ToolBarButton
     With tbr
       newButton = New ToolBarButton()
       With newButton
         .ImageIndex = 0
         .ToolTipText = "New Project (Ctrl+N)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .ImageIndex = 1
         .Style = ToolBarButtonStyle.DropDownButton
         .ToolTipText = "Open Project (Ctrl+O)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 2
         .Style = ToolBarButtonStyle.DropDownButton
         .ToolTipText = "Save Project (Ctrl+S)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Style = ToolBarButtonStyle.Separator
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .ImageIndex = 4
         .Style = ToolBarButtonStyle.DropDownButton
         .ToolTipText = "Import Project (Ctrl+I)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 5
         .Style = ToolBarButtonStyle.DropDownButton
         .ToolTipText = "Export Project (Ctrl+E)"
         .Enabled = False
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Style = ToolBarButtonStyle.Separator
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 7
         .ToolTipText = "Print (Ctrl+P) [" & _reportOutput.SelectedPrinterName & "]"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 8
         .ToolTipText = "Print Preview (Ctrl+V)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Style = ToolBarButtonStyle.Separator
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 10
         .ToolTipText = "Print Drawing [" & _reportOutput.SelectedPrinterName & "]"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 11
         .ToolTipText = "Preview Drawing"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 12
         ' The Export Drawing button is hidden, but it still fills its position, so the positions
         ' of the later buttons match ToolBarButtons.
         .ToolTipText = "Export Drawing"
         .Visible = False
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Style = ToolBarButtonStyle.Separator
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .ImageIndex = 14
         .ToolTipText = "Printer Setup (Ctrl+U)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Style = ToolBarButtonStyle.Separator
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 16
         .ToolTipText = "Output to Word (Ctrl+W)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 17
         .ToolTipText = "Output to Word Document (Ctrl+D)"
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .Style = ToolBarButtonStyle.Separator
       End With
       .Buttons.Add(newButton)

       newButton = New ToolBarButton()
       With newButton
         .ImageIndex = 19
         .ToolTipText = "Design Optimisation (Ctrl+M)"
       End With
       .Buttons.Add(newButton)

       ' Enabled only while the design is dirty, through Project_IsDesignDirtyChanged.
       newButton = New ToolBarButton()
       With newButton
         .Enabled = False
         .ImageIndex = 20
         .ToolTipText = "Design Calculations (Ctrl+C)"
       End With
       .Buttons.Add(newButton)
     End With

   End Sub

#End Region 'Toolbar

#Region "Toolbar Event Handlers"

   ''' <summary>
   ''' Converts the clicked button's position into a ToolBarButtons value.
   ''' </summary>
   Private Sub tbr_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles tbr.ButtonClick
     HandleToolBarButtonClick(CType(tbr.Buttons.IndexOf(e.Button), ToolBarButtons))
   End Sub

   ''' <summary>
   ''' Shared by toolbar clicks and keyboard shortcuts. A disabled button's command does nothing,
   ''' so shortcuts follow the same enabled state as the buttons. Save and Export pass the
   ''' currently stored paths, and they ask for a file name only when that path is empty.
   ''' </summary>
   Private Sub HandleToolBarButtonClick(ByVal buttonIndex As ToolBarButtons)
       If tbr.Buttons(CType(buttonIndex, Integer)).Enabled Then
           Select Case buttonIndex
               Case ToolBarButtons.NewProject
                   NewProject()
               Case ToolBarButtons.OpenProject
                   OpenProject()
               Case ToolBarButtons.SaveProject
                   SaveProject(Project.SharedInstance.ProjectPath)
               Case ToolBarButtons.ImportProject
                   ImportProject()
               Case ToolBarButtons.ExportProject
                   ExportProject(Project.SharedInstance.PortalTransferPath)
               Case ToolBarButtons.Print
                   Print()
               Case ToolBarButtons.PrintPreview
                   PrintPreview()
               Case ToolBarButtons.PrintDrawing
                   PrintDrawing()
               Case ToolBarButtons.PreviewDrawing
                   PreviewDrawing()
               Case ToolBarButtons.ExportDrawing
                   ExportDrawing()
               Case ToolBarButtons.PrinterSetup
                   PrinterSetup()
               Case ToolBarButtons.OutputToWord
                   OutputToWord()
               Case ToolBarButtons.OutputToWordDocument
                   OutputToWordDocument()
               Case ToolBarButtons.DesignOptimisation
                   DesignOptimisation()
               Case ToolBarButtons.DesignCalculations
                   DesignCalculations()
           End Select
       End If

   End Sub

   ''' <summary>
   ''' Pressing a drop-down arrow does one of two things. For Open and Import it builds the
   ''' recent-file menu. For Save and Export it runs the command with an empty path, which always
   ''' shows a file dialog.
   ''' </summary>
   Private Sub tbr_ButtonDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbr.ButtonDropDown

     Select Case tbr.Buttons.IndexOf(e.Button)
       Case ToolBarButtons.OpenProject
         InitializeOpenProjectToolBarButtonContextMenu()
       Case ToolBarButtons.SaveProject
         SaveProject()
       Case ToolBarButtons.ImportProject
         InitializeImportProjectToolBarButtonContextMenu()
       Case ToolBarButtons.ExportProject
         ExportProject()
     End Select

   End Sub

#End Region 'Toolbar Event Handlers

#Region "TreeView"

#Region "Setup Tree View"

   ''' <summary>
   ''' Rebuilds the whole tree from the shared project. Each node's Tag is a ToolkitOption holding
   ''' the page to edit, the report to print, the collection and item the node stands for, five
   ''' Boolean flags, and the action run on double-click. Group nodes pass no page and
   ''' OptionTypes.None. Building happens between BeginUpdate and EndUpdate, so the tree repaints
   ''' once.
   ''' </summary>
   Private Sub SetupTreeView()
	
     tvw.BeginUpdate()

     tvw.Nodes.Clear()

     Dim nextNode As TreeNode
     Dim rootNode As TreeNode
     Dim currentProject As Project = Project.SharedInstance

     ' Setup Root Level
     rootNode = New TreeNode("Building Dimensions")
     rootNode.Tag = New ToolkitOption(_buildingDimensionsPage, _
                                      _buildingReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     tvw.Nodes.Add(rootNode)
     rootNode = New TreeNode("Bay Dimensions")
     rootNode.Tag = New ToolkitOption(_bayDimensionsPage, _
                                      _bayReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     tvw.Nodes.Add(rootNode)

     ' Setup Load nodes
     rootNode = New TreeNode("Load Combinations")
     rootNode.Tag = New ToolkitOption(_loadCombinationsPage, _
                                      _loadReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     tvw.Nodes.Add(rootNode)

     ' Setup Site nodes
     rootNode = New TreeNode("Site Details")
     rootNode.Tag = New ToolkitOption(_siteDetailsPage, _
                                      _siteReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     tvw.Nodes.Add(rootNode)

     ' Setup Wind Load nodes
     rootNode = New TreeNode("Wind Loads")
     rootNode.Tag = New ToolkitOption(Nothing, _
                                      _windLoadReports, _
                                      Nothing, Nothing, False, False, False, True, True, ToolkitOption.OptionTypes.None)

     nextNode = New TreeNode("Dynamic Wind Pressure")
     nextNode.Tag = New ToolkitOption(_dynamicWindPressuresPage, _
                                      _dynamicWindPressuresReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     rootNode.Nodes.Add(nextNode)

     nextNode = New TreeNode("External Pressure Coefficients")
     nextNode.Tag = New ToolkitOption(_externalWindPressureCoefficientsPage, _
                                      _externalWindPressureCoefficientsReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     rootNode.Nodes.Add(nextNode)

     nextNode = New TreeNode("Internal Wind Pressure Coefficients")
     nextNode.Tag = New ToolkitOption(_internalWindPressureCoefficientsPage, _
                                      _internalWindPressureCoefficientsReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     rootNode.Nodes.Add(nextNode)

     nextNode = New TreeNode("Overall Applied Wind Loads")
     nextNode.Tag = New ToolkitOption(_overallAppliedWindLoadsPage, _
                                      _overallAppliedWindLoadsReport, _
                                      Nothing, Nothing, False, True, False, True, True, ToolkitOption.OptionTypes.Edit)
     rootNode.Nodes.Add(nextNode)
     
     tvw.Nodes.Add(rootNode)

     ' Setup Snow Load nodes
     rootNode = New TreeNode("Snow Loads")
     ' The snow root passes the case collection, so selecting it shows the snow case grid and
     ' enables snow load zones in tvw_AfterSelect.
     rootNode.Tag = New ToolkitOption(Nothing, _
                                      _snowReport, _
                                      Project.SharedInstance.SnowLoadCases, Nothing, True, False, False, True, True, ToolkitOption.OptionTypes.None)
     SetupSnowLoadCaseNodes(rootNode)
     tvw.Nodes.Add(rootNode)

     ' Setup Frames
     rootNode = New TreeNode("Purlins")
     rootNode.Tag = New ToolkitOption(Nothing, _
                                      _purlinReport, _
                                      Nothing, Nothing, False, False, False, True, True, ToolkitOption.OptionTypes.None)
     SetupFrameNodes(rootNode)
     tvw.Nodes.Add(rootNode)
		
     currentProject = Nothing
     ' Selecting the last root node, "Purlins", raises AfterSelect, which sets the toolbar states
     ' and clears the highlights in the views.
     tvw.SelectedNode = tvw.Nodes(tvw.Nodes.Count - 1)

     tvw.EndUpdate()

   End Sub

   ''' <summary>
   ''' The first child is the "Add a New Snow Load Case" placeholder, followed by one "Case n" node
   ''' per case. Callers reselect a case by its caption, so the "Case " prefix must match theirs.
   ''' </summary>
   Private Sub SetupSnowLoadCaseNodes(ByVal rootNode As TreeNode)
	
     rootNode.Nodes.Clear()

     Dim node As TreeNode = New TreeNode("Add a New Snow Load Case")
     node.Tag = New ToolkitOption(Nothing, _
                                  _snowReport, _
                                   Project.SharedInstance.SnowLoadCases, Nothing, True, False, False, True, True, ToolkitOption.OptionTypes.Add)
     rootNode.Nodes.Add(node)

     Dim caseNumber As Integer
     For Each snowCase As SnowLoadCase In Project.SharedInstance.SnowLoadCases
       caseNumber = snowCase.CaseNumber
       node = New TreeNode("Case " & caseNumber.ToString())
       node.Tag = New ToolkitOption(_snowLoadCasePage, _
                                    _snowReport, _
                                    Project.SharedInstance.SnowLoadCases, _
                                    snowCase, True, True, True, True, True, ToolkitOption.OptionTypes.Edit)
       rootNode.Nodes.Add(node)
     Next
	
   End Sub

   ''' <summary>
   ''' Adds one "Frame n" node per frame, each filled by SetupBayNodes.
   ''' </summary>
   Private Sub SetupFrameNodes(ByVal rootNode As TreeNode)
	
     rootNode.Nodes.Clear()

     Dim node As TreeNode
     Dim frameNumber As Integer
     For Each frame As BuildingDimensionsFrame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
       frameNumber = frame.FrameNumber
       node = New TreeNode("Frame " & frameNumber.ToString())
       node.Tag = New ToolkitOption(Nothing, _
         _purlinReport, Nothing, _
         frame, False, False, False, True, True, ToolkitOption.OptionTypes.None)
       SetupBayNodes(frameNumber, node)
       rootNode.Nodes.Add(node)
     Next
		
   End Sub

   ''' <summary>
   ''' The frame is looked up by position frameNumber - 1, so frame numbers are assumed to run from
   ''' 1 in list order; frame 3 is read from index 2. A group node is added only when its bay count
   ''' is nonzero, with the integer count used directly as the condition. Each bay node carries the
   ''' bay's purlin collection, so double-click and the context menu treat the bay node as a purlin
   ''' container.
   ''' </summary>
   Private Sub SetupBayNodes(ByVal frameNumber As Integer, ByVal rootNode As TreeNode)
	
     rootNode.Nodes.Clear()

     Dim bayNode As TreeNode
     Dim bayNumber As Integer
     Dim node As TreeNode
     
     With Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames(frameNumber - 1).BuildingBays

       If .NumberOfBaysAlongTheBuilding Then
         node = New TreeNode("Bays Along the Building")
         node.Tag = New ToolkitOption(Nothing, _
                                      _purlinReport, Nothing, _
                                      .AlongTheBuildingBays, False, False, False, True, True, ToolkitOption.OptionTypes.None)
         rootNode.Nodes.Add(node)
         For Each bayItem As Bay In .AlongTheBuildingBays
           bayNumber = bayItem.BayNumber
           bayNode = New TreeNode("Bay " & bayNumber.ToString())
           bayNode.Tag = New ToolkitOption(Nothing, _
                                           _purlinReport, _
                                           bayItem.BayPurlins, bayItem, True, False, False, True, True, ToolkitOption.OptionTypes.None)
           SetupPurlinNodes(bayItem, bayNode)
           node.Nodes.Add(bayNode)
         Next
       End If

       If .NumberOfBaysAcrossTheBuilding Then
         node = New TreeNode("Bays Across the Building")
         node.Tag = New ToolkitOption(Nothing, _
                                      _purlinReport, _
                                      Nothing, .AcrossTheBuildingBays, False, False, False, True, True, ToolkitOption.OptionTypes.None)
         rootNode.Nodes.Add(node)
         For Each bayItem As Bay In .AcrossTheBuildingBays
           bayNumber = bayItem.BayNumber
           bayNode = New TreeNode("Bay " & bayNumber.ToString())
           bayNode.Tag = New ToolkitOption(Nothing, _
                                           _purlinReport, _
                                           bayItem.BayPurlins, bayItem, True, False, False, True, True, ToolkitOption.OptionTypes.None)
           SetupPurlinNodes(bayItem, bayNode)
           node.Nodes.Add(bayNode)
         Next
       End If

     End With
	
   End Sub

   ''' <summary>
   ''' Starts with an "Add a New Purlin Run" placeholder that carries the bay as its item, then
   ''' lists the bay's purlins sorted by ascending run number. Both the bay node and its
   ''' placeholder carry the bay. A search by item object therefore finds the bay node first,
   ''' because parents are visited before their children.
   ''' </summary>
   Private Sub SetupPurlinNodes(ByVal bayItem As Bay, ByVal rootNode As TreeNode)
	
     rootNode.Nodes.Clear()
     Dim node As TreeNode = New TreeNode("Add a New Purlin Run")
     node.Tag = New ToolkitOption(Nothing, _
                                  _purlinReport, _
                                  bayItem.BayPurlins, bayItem, True, False, False, True, True, ToolkitOption.OptionTypes.Add)
     rootNode.Nodes.Add(node)

     Dim purlinRunNumber As Integer
     Dim sortedCollection As SortedCollectionBase = New SortedCollectionBase(bayItem.BayPurlins)
     sortedCollection.ApplySort("PurlinRunNumber", System.ComponentModel.ListSortDirection.Ascending)
     For Each purlinItem As BayPurlin In sortedCollection
       purlinRunNumber = purlinItem.PurlinRunNumber
       node = New TreeNode("Purlin Run " & purlinRunNumber.ToString())
       node.Tag = New ToolkitOption(Nothing, _
                                    _purlinReport, _
                                    bayItem.BayPurlins, purlinItem, True, True, True, True, True, ToolkitOption.OptionTypes.None)
       rootNode.Nodes.Add(node)
     Next
	
   End Sub

#End Region 'Setup Tree View

#Region "Node management"

   ''' <summary>
   ''' A depth-first search that returns the first node whose caption matches, checking each parent
   ''' before its children. Captions repeat across the tree; for example, "Bay 1" appears under
   ''' every frame and under both bay groups. Callers therefore narrow the search by passing a
   ''' subtree, such as a frame node's children.
   ''' </summary>
   Private Function NodeFromText(ByVal nodes As TreeNodeCollection, ByVal searchText As String) As TreeNode

     For Each node As TreeNode In nodes
       If node.Text = searchText Then Return node
       If node.Nodes.Count <> 0 Then
         node = NodeFromText(node.Nodes, searchText)
         If Not node Is Nothing Then Return node
       End If
     Next

     Return Nothing

   End Function

   ''' <summary>
   ''' The same search, matching tags by reference identity instead of captions.
   ''' </summary>
   Private Function NodeFromTag(ByVal nodes As TreeNodeCollection, ByVal searchTag As Object) As TreeNode

     For Each node As TreeNode In nodes
       If node.Tag Is searchTag Then Return node
       If node.Nodes.Count <> 0 Then
         node = NodeFromTag(node.Nodes, searchTag)
         If Not node Is Nothing Then Return node
       End If
     Next

     Return Nothing

   End Function

   ''' <summary>
   ''' The same search again, matching a node's ToolkitOption ItemObject by reference. Nodes with
   ''' other tags are skipped, but their children are still searched. The views and grids use this
   ''' to select the node for a clicked graphic or row.
   ''' </summary>
   Private Function NodeFromToolkitOptionItemObject(ByVal nodes As TreeNodeCollection, ByVal itemTag As Object) As TreeNode

     For Each node As TreeNode In nodes
       If Not node.Tag Is Nothing Then
         Dim interim As Object = node.Tag
         Dim tkOption As ToolkitOption
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
             tkOption = CType(interim, ToolkitOption)
             If tkOption.ItemObject Is itemTag Then Return node
         End Select
       End If
       If node.Nodes.Count <> 0 Then
         node = NodeFromToolkitOptionItemObject(node.Nodes, itemTag)
         If Not node Is Nothing Then Return node
       End If
     Next

     Return Nothing

   End Function

#End Region 'Node management

#Region "Event Handlers"

   ''' <summary>
   ''' Updates everything that depends on the selected node. The print and word-output toolbar
   ''' buttons follow the node's flags. A snow case collection shows the snow grid in pnl and
   ''' enables snow load zones. Then the node's item decides the highlighting. A frame highlights
   ''' itself, and a bay group highlights its frame. A bay or purlin highlights its frame and bay
   ''' in all views and shows the bay purlin grid, and a purlin or snow case also selects its
   ''' graphic.
   ''' </summary>
   Private Sub tvw_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw.AfterSelect

     ' UpdatePurlins sets this while it rebuilds nodes, so selection changes during the rebuild
     ' are ignored.
     If Me._skipTreeviewEvent_AfterSelect Then Exit Sub

     Dim node As TreeNode = e.Node
     If node Is Nothing Then Exit Sub

     Dim interim As Object = node.Tag
     If interim Is Nothing Then Exit Sub

     Dim allowPrint As Boolean
     Dim allowOutputToWord As Boolean

     Select Case interim.GetType.ToString()
       Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
         Dim tkOption As ToolkitOption = CType(interim, ToolkitOption)

         allowPrint = tkOption.AllowPrint
         allowOutputToWord = tkOption.AllowOutputToWord
         With tbr
           .Buttons(ToolBarButtons.Print).Enabled = allowPrint
           .Buttons(ToolBarButtons.PrintPreview).Enabled = allowPrint
           .Buttons(ToolBarButtons.PrintDrawing).Enabled = allowPrint
           .Buttons(ToolBarButtons.PreviewDrawing).Enabled = allowPrint
           .Buttons(ToolBarButtons.ExportDrawing).Enabled = allowPrint
           .Buttons(ToolBarButtons.OutputToWord).Enabled = allowOutputToWord
           .Buttons(ToolBarButtons.OutputToWordDocument).Enabled = allowOutputToWord
         End With

         Dim collectionObject As Object = tkOption.CollectionObject
         If collectionObject Is Nothing Then
           _planViewForm.EnableSnowLoadZones = False
         Else
           Select Case collectionObject.GetType().ToString()
             Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
               _snowLoadCasesGridForm.SelectedSnowLoadCases = CType(collectionObject, SnowLoadCases)
               ' An already displayed grid is only given its new collection, not shown again.
               If Not _snowLoadCasesGridForm.Parent Is pnl Then _snowLoadCasesGridForm.Show(pnl)
               _planViewForm.EnableSnowLoadZones = True
             Case Else
               _planViewForm.EnableSnowLoadZones = False
           End Select
         End If

         Dim itemObject As Object = tkOption.ItemObject
         If itemObject Is Nothing Then
           With _planViewForm
             .HighlightedFrame = Nothing
             .HighlightedBay = Nothing
           End With
           _alongViewForm.HighlightedBay = Nothing
           _acrossViewForm.HighlightedBay = Nothing
         Else
           Select Case itemObject.GetType().ToString()
             Case "Evriria.Solrorel.Design.Projects.SnowLoadCase"
               ' A graphic whose Tag is the same case object is selected only when it is not
               ' already selected, so an existing selection is not repeated.
               With _planViewForm.dsu
                 For Each obj As GraphicObject In .DrawingObjects
                   If obj.Tag Is itemObject Then
                     If obj.Selected = False Then
                       .SelectedObject = obj
                       Exit For
                     End If
                   End If
                 Next
               End With
             Case "Evriria.Solrorel.Design.Projects.BuildingDimensionsFrame"
               With _planViewForm
                 .HighlightedFrame = CType(itemObject, BuildingDimensionsFrame)
                 .HighlightedBay = Nothing
               End With
               _alongViewForm.HighlightedBay = Nothing
               _acrossViewForm.HighlightedBay = Nothing
             Case "Evriria.Solrorel.Design.Projects.Bays"
               With _planViewForm
                 ' A Bays collection's parent is a BuildingBays, whose parent is the frame; the
                 ' casts assume this ownership chain.
                 .HighlightedFrame = CType(CType(CType(itemObject, Bays).Parent, BuildingBays).Parent, BuildingDimensionsFrame)
                 .HighlightedBay = Nothing
               End With
               _alongViewForm.HighlightedBay = Nothing
               _acrossViewForm.HighlightedBay = Nothing
             Case "Evriria.Solrorel.Design.Projects.Bay"
               _bayPurlinsGridForm.SelectedBayPurlins = CType(itemObject, Bay).BayPurlins
               If Not _bayPurlinsGridForm.Parent Is pnl Then _bayPurlinsGridForm.Show(pnl)

               With _planViewForm
                 ' The parent chain from a bay to its frame runs Bay, Bays, BuildingBays,
                 ' BuildingDimensionsFrame.
                 .HighlightedFrame = CType(CType(CType(CType(itemObject, Bay).Parent, Bays).Parent, BuildingBays).Parent, BuildingDimensionsFrame)
                 .HighlightedBay = CType(itemObject, Bay)
               End With
               _alongViewForm.HighlightedBay = CType(itemObject, Bay)
               _acrossViewForm.HighlightedBay = CType(itemObject, Bay)
               Exit Sub
             Case "Evriria.Solrorel.Design.Projects.BayPurlin"
               ' The grid shows all of the bay's purlins and then selects the row for this
               ' purlin.
               _bayPurlinsGridForm.SelectedBayPurlins = CType(CType(itemObject, BayPurlin).Parent, BayPurlins)
               If Not _bayPurlinsGridForm.Parent Is pnl Then _bayPurlinsGridForm.Show(pnl)
               _bayPurlinsGridForm.SelectedBayPurlin = CType(itemObject, BayPurlin)

               Dim bayItem As Bay = CType(CType(CType(itemObject, BayPurlin).Parent, BayPurlins).Parent, Bay)
               With _planViewForm
                 .HighlightedFrame = CType(CType(CType(bayItem.Parent, Bays).Parent, BuildingBays).Parent, BuildingDimensionsFrame)
                 .HighlightedBay = bayItem
               End With
               _alongViewForm.HighlightedBay = bayItem
               _acrossViewForm.HighlightedBay = bayItem

               With _planViewForm.dsu
                 For Each obj As GraphicObject In .DrawingObjects
                   If obj.Tag Is itemObject Then
                     If obj.Selected = False Then
                       .SelectedObject = obj
                       Exit For
                     End If
                   End If
                 Next
               End With

               With _alongViewForm.dsu
                 For Each obj As GraphicObject In .DrawingObjects
                   If obj.Tag Is itemObject Then
                     If obj.Selected = False Then
                       .SelectedObject = obj
                       Exit For
                     End If
                   End If
                 Next
               End With

               With _acrossViewForm.dsu
                 For Each obj As GraphicObject In .DrawingObjects
                   If obj.Tag Is itemObject Then
                     If obj.Selected = False Then
                       .SelectedObject = obj
                       Exit For
                     End If
                   End If
                 Next
               End With

               Exit Sub
             Case Else
               With _planViewForm
                 .HighlightedFrame = Nothing
                 .HighlightedBay = Nothing
               End With
               _alongViewForm.HighlightedBay = Nothing
               _acrossViewForm.HighlightedBay = Nothing
           End Select
         End If
     End Select

   End Sub

   ''' <summary>
   ''' Runs the node's default action through the context menu handler, choosing the caption that
   ''' matches the node's collection type. For example, a snow case node runs "Edit Snow Load Case"
   ''' and a bay's placeholder runs "Add Purlin Run". OptionTypes.None does nothing.
   ''' </summary>
   Private Sub tvw_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvw.DoubleClick

     Dim node As TreeNode = tvw.SelectedNode
     If node Is Nothing Then Exit Sub
		
     Dim interim As Object = node.Tag
     If interim Is Nothing Then Exit Sub

     Select Case interim.GetType().ToString()
       Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
         Dim tkOption As ToolkitOption = CType(interim, ToolkitOption)
         Dim collectionObject As Object = tkOption.CollectionObject

         Select Case tkOption.DefaultOption
           Case ToolkitOption.OptionTypes.None

           Case ToolkitOption.OptionTypes.Add
             If collectionObject Is Nothing Then
               TreeViewContextMenu_Click(New MenuItem("Add"), New EventArgs())
             Else
               Select Case collectionObject.GetType().ToString()
                 Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
                   TreeViewContextMenu_Click(New MenuItem("Add Snow Load Case"), New EventArgs())
                 Case "Evriria.Solrorel.Design.Projects.BayPurlins"
                   TreeViewContextMenu_Click(New MenuItem("Add Purlin Run"), New EventArgs())
                 Case Else
                   TreeViewContextMenu_Click(New MenuItem("Add"), New EventArgs())
               End Select
             End If
           Case ToolkitOption.OptionTypes.Edit
             If collectionObject Is Nothing Then
               TreeViewContextMenu_Click(New MenuItem("Edit"), New EventArgs())
             Else
               Select Case collectionObject.GetType().ToString()
                 Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
                   TreeViewContextMenu_Click(New MenuItem("Edit Snow Load Case"), New EventArgs())
                 Case "Evriria.Solrorel.Design.Projects.BayPurlins"
                   TreeViewContextMenu_Click(New MenuItem("Edit Purlin Run"), New EventArgs())
                 Case Else
                   TreeViewContextMenu_Click(New MenuItem("Edit"), New EventArgs())
               End Select
             End If
           Case ToolkitOption.OptionTypes.Delete
             If collectionObject Is Nothing Then
               TreeViewContextMenu_Click(New MenuItem("Delete"), New EventArgs())
             Else
               Select Case collectionObject.GetType().ToString()
                 Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
                   TreeViewContextMenu_Click(New MenuItem("Delete Snow Load Case"), New EventArgs())
                 Case "Evriria.Solrorel.Design.Projects.BayPurlins"
                   TreeViewContextMenu_Click(New MenuItem("Delete Purlin Run"), New EventArgs())
                 Case Else
                   TreeViewContextMenu_Click(New MenuItem("Delete"), New EventArgs())
               End Select
             End If
           Case ToolkitOption.OptionTypes.Print
             TreeViewContextMenu_Click(New MenuItem("Print"), New EventArgs())
           Case ToolkitOption.OptionTypes.PrintPreview
             TreeViewContextMenu_Click(New MenuItem("Print Preview"), New EventArgs())
           Case ToolkitOption.OptionTypes.OutputToWord
             TreeViewContextMenu_Click(New MenuItem("Output to Word"), New EventArgs())
           Case ToolkitOption.OptionTypes.OutputToWordDocument
             TreeViewContextMenu_Click(New MenuItem("Output to Word Document"), New EventArgs())
         End Select
     End Select

   End Sub

   ''' <summary>
   ''' Pressing Enter in the tree behaves like a double-click on the selected node.
   ''' </summary>
   Private Sub tvw_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tvw.KeyPress
     Select Case e.KeyChar
       Case System.Convert.ToChar(Keys.Enter)
         tvw_DoubleClick(tvw, New EventArgs())
         e.Handled = True
     End Select
   End Sub

   ''' <summary>
   ''' Builds the context menu for a node's ToolkitOption. It is rebuilt on every mouse down, so
   ''' enabled and checked states reflect the current flags. The Add, Edit and Delete captions
   ''' depend on the collection type. One item per tab page switches views, and the plan-view
   ''' display toggles appear only while the plan tab is selected. The MouseDown handlers attach
   ''' the same menu to the views and grids.
   ''' </summary>
   Private Function TreeViewContextMenu(ByVal tkOption As ToolkitOption) As ContextMenu

     Dim treeMenu As ContextMenu = New ContextMenu()
     Dim item As MenuItem
     Dim collectionObject As Object
     Dim viewPage As TabPage

     With tkOption
       collectionObject = tkOption.CollectionObject

       If collectionObject Is Nothing Then
         item = New MenuItem("Add", AddressOf TreeViewContextMenu_Click)
       Else
         Select Case collectionObject.GetType().ToString()
           Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
             item = New MenuItem("Add Snow Load Case", AddressOf TreeViewContextMenu_Click)
           Case "Evriria.Solrorel.Design.Projects.BayPurlins"
             item = New MenuItem("Add Purlin Run", AddressOf TreeViewContextMenu_Click)
           Case Else
             item = New MenuItem("Add", AddressOf TreeViewContextMenu_Click)
         End Select
       End If
       item.Enabled = .AllowAdd
       treeMenu.MenuItems.Add(item)
       If collectionObject Is Nothing Then
         item = New MenuItem("Edit", AddressOf TreeViewContextMenu_Click)
       Else
         Select Case collectionObject.GetType().ToString()
           Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
             item = New MenuItem("Edit Snow Load Case", AddressOf TreeViewContextMenu_Click)
           Case "Evriria.Solrorel.Design.Projects.BayPurlins"
             item = New MenuItem("Edit Purlin Run", AddressOf TreeViewContextMenu_Click)
           Case Else
             item = New MenuItem("Edit", AddressOf TreeViewContextMenu_Click)
         End Select
       End If
       item.Enabled = .AllowEdit
       treeMenu.MenuItems.Add(item)
       If collectionObject Is Nothing Then
         item = New MenuItem("Delete", AddressOf TreeViewContextMenu_Click)
       Else
         Select Case collectionObject.GetType().ToString()
           Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
             item = New MenuItem("Delete Snow Load Case", AddressOf TreeViewContextMenu_Click)
           Case "Evriria.Solrorel.Design.Projects.BayPurlins"
             item = New MenuItem("Delete Purlin Run", AddressOf TreeViewContextMenu_Click)
           Case Else
             item = New MenuItem("Delete", AddressOf TreeViewContextMenu_Click)
         End Select
       End If
       item.Enabled = .AllowDelete
       treeMenu.MenuItems.Add(item)
       treeMenu.MenuItems.Add("-")
       item = New MenuItem("Print", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       treeMenu.MenuItems.Add(item)
       item = New MenuItem("Print Preview", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       treeMenu.MenuItems.Add(item)
       treeMenu.MenuItems.Add("-")
       item = New MenuItem("Print Drawing", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       treeMenu.MenuItems.Add(item)
       item = New MenuItem("Preview Drawing", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       treeMenu.MenuItems.Add(item)
       item = New MenuItem("Export Drawing", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       item.Visible = False
       treeMenu.MenuItems.Add(item)
       treeMenu.MenuItems.Add("-")
       item = New MenuItem("Output to Word", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       treeMenu.MenuItems.Add(item)
       item = New MenuItem("Output to Word Document", AddressOf TreeViewContextMenu_Click)
       item.Enabled = .AllowPrint
       treeMenu.MenuItems.Add(item)
       treeMenu.MenuItems.Add("-")

       ' "Design Optimisation" is always enabled, while "Design Calculations" below follows the
       ' dirty flag.
       item = New MenuItem("Design Optimisation", AddressOf TreeViewContextMenu_Click)
       item.Enabled = True
       treeMenu.MenuItems.Add(item)

       item = New MenuItem("Design Calculations", AddressOf TreeViewContextMenu_Click)
       item.Enabled = Project.SharedInstance.IsDesignDirty
       treeMenu.MenuItems.Add(item)
       item = New MenuItem("Automatic Calculations", AddressOf TreeViewContextMenu_Click)
       item.Checked = _automaticDesignCalculations
       treeMenu.MenuItems.Add(item)
       treeMenu.MenuItems.Add("-")

       For Each viewPage In tab.TabPages
         item = New MenuItem(viewPage.Text, AddressOf TreeViewContextMenu_Click)
         item.Checked = viewPage Is tab.SelectedTab
         item.Enabled = viewPage.Enabled
         treeMenu.MenuItems.Add(item)
       Next

       ' Compared with the caption set in InitializeTabControl; changing either one breaks this
       ' check.
       If tab.SelectedTab.Text = "Plan View" Then
         treeMenu.MenuItems.Add("-")
         item = New MenuItem("View Wind Zones for Face 1", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewWindZonesForFace1
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Wind Zones for Face 2", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewWindZonesForFace2
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Wind Zones for Face 3", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewWindZonesForFace3
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Wind Zones for Face 4", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewWindZonesForFace4
         treeMenu.MenuItems.Add(item)
         treeMenu.MenuItems.Add("-")
         item = New MenuItem("View Frame Dimensions", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewFrameDimensions
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Bay Dimensions", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewBayDimensions
         treeMenu.MenuItems.Add(item)
         treeMenu.MenuItems.Add("-")
         item = New MenuItem("View Purlin Labels And Key", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewPurlinLabelsAndKey
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Purlin Failure Highlights", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewPurlinFailureHighlights
         treeMenu.MenuItems.Add(item)
         treeMenu.MenuItems.Add("-")
         item = New MenuItem("View Purlin Connections", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewPurlinConnections
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Purlin Restraints", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewPurlinRestraints
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Purlin Stays", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewPurlinStays
         treeMenu.MenuItems.Add(item)
         item = New MenuItem("View Purlin Cover Zone", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewPurlinCoverZone
         treeMenu.MenuItems.Add(item)
         treeMenu.MenuItems.Add("-")
         item = New MenuItem("View Snow Load Zones", AddressOf TreeViewContextMenu_Click)
         item.Checked = _planViewForm.ViewSnowLoadZones
         treeMenu.MenuItems.Add(item)
       End If

       ' "Purlin Properties" appears only for nodes whose collection is a bay's purlins: the bay
       ' node, its placeholder and each purlin run node.
       If Not collectionObject Is Nothing AndAlso collectionObject.GetType.ToString = "Evriria.Solrorel.Design.Projects.BayPurlins" Then
         treeMenu.MenuItems.Add("-")
         item = New MenuItem("Purlin Properties", AddressOf TreeViewContextMenu_Click)
         item.Enabled = .AllowEdit
         treeMenu.MenuItems.Add(item)
       End If
     End With

     Return treeMenu

   End Function

   ''' <summary>
   ''' Selects the node under the pointer before the menu opens, so a right-click acts on the node
   ''' that was clicked rather than the previous selection. Clicking empty space keeps the current
   ''' selection. When the node has no ToolkitOption tag, a default ToolkitOption is used so the
   ''' menu can still be built.
   ''' </summary>
   Private Sub tvw_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw.MouseDown

     Dim node As TreeNode = tvw.GetNodeAt(e.X, e.Y)
     If node Is Nothing Then node = tvw.SelectedNode

     Dim tkOption As New ToolkitOption
     If Not node Is Nothing Then
       tvw.SelectedNode = node
       Dim interim As Object = node.Tag
       If Not interim Is Nothing Then
         If interim.GetType.ToString = "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption" Then
           tkOption = CType(interim, ToolkitOption)
         End If
       End If
     End If
     tvw.ContextMenu = TreeViewContextMenu(tkOption)
   End Sub

   ''' <summary>
   ''' The central command handler for menu items, toolbar buttons, double-clicks and key presses,
   ''' dispatched on the sender's caption. It acts on the selected tree node's ToolkitOption and
   ''' checks the node's flags again, so a call made from the toolbar obeys the same limits. With
   ''' no node, or no tag, only the two design commands run.
   ''' </summary>
   Private Sub TreeViewContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
	
     Dim nodeTag As Object = Nothing

     Dim node As TreeNode = tvw.SelectedNode
     If Not node Is Nothing Then nodeTag = node.Tag
     If nodeTag Is Nothing Then
       Select Case CType(sender, MenuItem).Text
         Case "Design Optimisation"
           ' Menu option only
           DesignOptimisation()
         Case "Design Calculations"
           ' Menu option only
           DesignCalculations()
       End Select
       Exit Sub
     End If

     If nodeTag.GetType().ToString() = "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption" Then
		
       Dim tkOption As ToolkitOption = CType(nodeTag, ToolkitOption)
		
       Select Case CType(sender, MenuItem).Text
           Case "Add", "Add Snow Load Case", "Add Purlin Run"
               If tkOption.AllowAdd Then
                   Dim collectionObject As Object = tkOption.CollectionObject
                   Select Case collectionObject.GetType().ToString()
                       Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
                           Dim snowCases As SnowLoadCases = CType(collectionObject, SnowLoadCases)
                           ' The new case is added before the page opens, and the page is given
                           ' its case number. On cancel the case is removed again. On OK, the
                           ' snow subtree is rebuilt, the new "Case n" node is selected by
                           ' caption, and the plan view is set up again.
                           Dim snowCase As SnowLoadCase = New SnowLoadCase(snowCases)
                           snowCases.Add(snowCase)

                           Dim page As WizardPageFormBase = _snowLoadCasePage
                           CType(page, SnowLoadCasePage).CaseNumber = snowCase.CaseNumber

                           Dim container As PageContainer = New PageContainer()
                           With container
                               .ShowDialog(Me, page)
                               If .DialogResult = DialogResult.OK Then

                                   Dim snowLoadCasesNode As TreeNode = NodeFromText(tvw.Nodes, "Snow Loads")
                                   SetupSnowLoadCaseNodes(snowLoadCasesNode)
                                   tvw.SelectedNode = NodeFromText(snowLoadCasesNode.Nodes, "Case " & snowCase.CaseNumber.ToString())
                                   _planViewForm.SetupView(True)

                               Else

                                   snowCases.Remove(snowCase)

                               End If
                           End With
                       Case "Evriria.Solrorel.Design.Projects.BayPurlins"
                           Dim purlinItems As BayPurlins = CType(collectionObject, BayPurlins)
                           Dim purlinRunDialog As AddPurlinRun = New AddPurlinRun()
                           ' The dialog receives this explorer as its last argument.
                           purlinRunDialog.ShowDialog(Me, False, purlinItems, Nothing, Me)
                   End Select
               End If
           Case "Edit", "Edit Snow Load Case", "Edit Purlin Run"
               If tkOption.AllowEdit Then
                   Dim collectionObject As Object = tkOption.CollectionObject
                   ' Editing a purlin run always opens the run's first segment. StartBayIndex
                   ' picks the bay within the same bay collection, and StartPurlinID picks the
                   ' purlin within that bay. For a run spanning the bays at indexes 1 to 3,
                   ' choosing its segment in the third bay still passes bay 1's purlins and
                   ' purlin to the dialog.
                   If Not collectionObject Is Nothing AndAlso collectionObject.GetType.ToString() = "Evriria.Solrorel.Design.Projects.BayPurlins" Then
                       Dim purlinItems As BayPurlins = CType(collectionObject, BayPurlins)
                       Dim purlinItem As BayPurlin = CType(tkOption.ItemObject, BayPurlin)
                       Dim bayItem As Bay = CType(purlinItems.Parent, Bay)
                       Dim bayItems As Bays = CType(bayItem.Parent, Bays)
                       Dim startBayPurlins As BayPurlins = bayItems(purlinItem.StartBayIndex).BayPurlins
                       Dim startBayPurlin As BayPurlin = startBayPurlins(purlinItem.StartPurlinID)
                       Dim purlinRunDialog As AddPurlinRun = New AddPurlinRun()
                       purlinRunDialog.ShowDialog(Me, True, startBayPurlins, startBayPurlin, Me)
                   Else
                       ' Other nodes edit their page in a PageContainer; the snow page is first
                       ' pointed at the node's case.
                       Dim page As WizardPageFormBase = tkOption.Page
                       Select Case page.GetType().ToString()
                           Case "Evriria.Solrorel.Design.Windows.Forms.SnowLoadCasePage"
                               Dim snowCase As SnowLoadCase = CType(tkOption.ItemObject, SnowLoadCase)
                               Dim casePage As SnowLoadCasePage = CType(page, SnowLoadCasePage)
                               casePage.CaseNumber = snowCase.CaseNumber
                       End Select

                       Dim container As PageContainer = New PageContainer()
                       With container
                           .ShowDialog(Me, page)
                           If .DialogResult = DialogResult.OK Then

                               Select Case page.GetType.ToString()
                                   Case "Evriria.Solrorel.Design.Windows.Forms.SnowLoadCasePage"
                                       _planViewForm.SetupView(True)
                                   ' After building or bay dimensions change, the purlin subtree
                                   ' and all three views are rebuilt. A snow edit rebuilds only
                                   ' the plan view.
                                   Case "Evriria.Solrorel.Design.Windows.Forms.BuildingProjectWizardPage2"
                                       Dim purlinsNode As TreeNode = NodeFromText(tvw.Nodes, "Purlins")
                                       SetupFrameNodes(purlinsNode)

                                       _planViewForm.SetupView()
                                       _alongViewForm.SetupView()
                                       _acrossViewForm.SetupView()
                                   Case "Evriria.Solrorel.Design.Windows.Forms.BuildingProjectWizardPage3"
                                       Dim purlinsNode As TreeNode = NodeFromText(tvw.Nodes, "Purlins")
                                       SetupFrameNodes(purlinsNode)

                                       _planViewForm.SetupView()
                                       _alongViewForm.SetupView()
                                       _acrossViewForm.SetupView()
                               End Select
                           End If
                       End With
                   End If

               End If
           Case "Delete", "Delete Snow Load Case", "Delete Purlin Run"
               If tkOption.AllowDelete Then
                   Dim collectionObject As Object = tkOption.CollectionObject
                   Select Case collectionObject.GetType().ToString()
                       Case "Evriria.Solrorel.Design.Projects.SnowLoadCases"
                           ' Deleting a snow case rebuilds the snow subtree and selects the "Snow
                           ' Loads" root, because the deleted case's node no longer exists.
                           Dim snowCases As SnowLoadCases = CType(collectionObject, SnowLoadCases)
                           Dim snowCase As SnowLoadCase = CType(tkOption.ItemObject, SnowLoadCase)
                           snowCases.Remove(snowCase)

                           Dim snowLoadCasesNode As TreeNode = NodeFromText(tvw.Nodes, "Snow Loads")
                           SetupSnowLoadCaseNodes(snowLoadCasesNode)
                           tvw.SelectedNode = snowLoadCasesNode

                           _planViewForm.SetupView(True)
                       Case "Evriria.Solrorel.Design.Projects.BayPurlins"
                           Dim purlinItems As BayPurlins = CType(collectionObject, BayPurlins)
                           Dim purlinItem As BayPurlin = CType(tkOption.ItemObject, BayPurlin)
                           ' Removes the run from every bay and rebuilds the frame's subtree. It
                           ' then selects the bay node by walking the captions: "Frame n", then
                           ' the along or across group, then "Bay n". "Bay n" alone is not unique
                           ' in the tree.
                           DeletePurlinRun(purlinItems, purlinItem)
                           UpdatePurlins(purlinItems, purlinItem)
                           Dim bayItem As Bay = CType(purlinItems.Parent, Bay)
                           Dim bayItems As Bays = CType(bayItem.Parent, Bays)
                           Dim frameBays As BuildingBays = CType(bayItems.Parent, BuildingBays)
                           Dim frame As BuildingDimensionsFrame = CType(frameBays.Parent, BuildingDimensionsFrame)
                           Dim targetNode As TreeNode = NodeFromText(tvw.Nodes, "Frame " & frame.FrameNumber.ToString())
                           If bayItem.IsAlongTheBuildingBay Then
                               targetNode = NodeFromText(targetNode.Nodes, "Bays Along the Building")
                           Else
                               targetNode = NodeFromText(targetNode.Nodes, "Bays Across the Building")
                           End If
                           targetNode = NodeFromText(targetNode.Nodes, "Bay " & bayItem.BayNumber.ToString())
                           tvw.SelectedNode = targetNode
                   End Select
               End If
           Case "Print"
               If tkOption.AllowPrint Then
                   With _reportOutput
                       .Report = ReportFromTreeViewTag(nodeTag)
                       If Not .Report Is Nothing Then .ToPrinter()
                   End With
               End If
           Case "Print Preview"
               If tkOption.AllowPrint Then
                   With _reportOutput
                       .Report = ReportFromTreeViewTag(nodeTag)
                       If Not .Report Is Nothing Then .ToPrintPreview(Nothing)
                   End With
               End If
           ' Uses the plan view drawing report rather than the node's own report.
           Case "Print Drawing"
               ' Note: not using tkOption.Report for this drawing
               If tkOption.AllowPrint Then
                   With _reportOutput
                       .Report = _planViewDrawingReport
                       _planViewDrawingReport.Project = Project.SharedInstance
                       If Not .Report Is Nothing Then .ToPrinter()
                   End With
               End If

           Case "Preview Drawing"
               ' Note: not using tkOption.Report for this drawing
               If tkOption.AllowPrint Then
                   With _reportOutput
                       .Report = _planViewDrawingReport
                       _planViewDrawingReport.Project = Project.SharedInstance
                       If Not .Report Is Nothing Then .ToPrintPreview(Nothing)
                   End With
               End If

           Case "Export Drawing"
               ' Note: not using tkOption.Report for this drawing
               If tkOption.AllowPrint Then
                   Dim saveDialog As SaveFileDialog = New SaveFileDialog()
                   With saveDialog
                       ' AddExtension appends ".dxf" when the user types a name without an
                       ' extension.
                       .DefaultExt = ".dxf"
                       .Title = "Save Drawing As"
                       .Filter = "AutoCAD Drawing Interchange Format (*." & .DefaultExt & ")|*." & .DefaultExt & "|All Files (*.*)|*.*"
                       .AddExtension = True
                       If .ShowDialog() = DialogResult.OK Then
                           _planViewForm.toDXF(.FileName)
                       End If
                   End With
               End If

           Case "Output to Word"
               If tkOption.AllowOutputToWord Then
                   With _reportOutput
                       .Report = ReportFromTreeViewTag(nodeTag)
                       If Not .Report Is Nothing Then .ToWord()
                   End With
               End If
           Case "Output to Word Document"
               If tkOption.AllowOutputToWord Then
                   With _reportOutput
                       .Report = ReportFromTreeViewTag(nodeTag)
                       If Not .Report Is Nothing Then .ToWordDocument()
                   End With
               End If

           Case "Design Optimisation"
               DesignOptimisation()
           Case "Design Calculations"
               DesignCalculations()

           Case "Automatic Calculations"
               _automaticDesignCalculations = Not _automaticDesignCalculations

           Case "View Wind Zones for Face 1"
               _planViewForm.ViewWindZonesForFace1 = Not _planViewForm.ViewWindZonesForFace1

           Case "View Wind Zones for Face 2"
               _planViewForm.ViewWindZonesForFace2 = Not _planViewForm.ViewWindZonesForFace2

           Case "View Wind Zones for Face 3"
               _planViewForm.ViewWindZonesForFace3 = Not _planViewForm.ViewWindZonesForFace3

           Case "View Wind Zones for Face 4"
               _planViewForm.ViewWindZonesForFace4 = Not _planViewForm.ViewWindZonesForFace4

           Case "View Frame Dimensions"
               _planViewForm.ViewFrameDimensions = Not _planViewForm.ViewFrameDimensions

           Case "View Bay Dimensions"
               _planViewForm.ViewBayDimensions = Not _planViewForm.ViewBayDimensions

           Case "View Purlin Labels And Key"
               ' These two are mutually exclusive display modes rather than toggles: choosing one
               ' switches the other off.
               _planViewForm.ViewPurlinLabelsAndKey = True
               _planViewForm.ViewPurlinFailureHighlights = False

           Case "View Purlin Failure Highlights"
               _planViewForm.ViewPurlinFailureHighlights = True
               _planViewForm.ViewPurlinLabelsAndKey = False

           Case "View Purlin Distances"
               _planViewForm.ViewPurlinDistances = Not _planViewForm.ViewPurlinDistances

           Case "View Purlin Connections"
               _planViewForm.ViewPurlinConnections = Not _planViewForm.ViewPurlinConnections

           Case "View Purlin Restraints"
               _planViewForm.ViewPurlinRestraints = Not _planViewForm.ViewPurlinRestraints

           Case "View Purlin Cover Zone"
               _planViewForm.ViewPurlinCoverZone = Not _planViewForm.ViewPurlinCoverZone

           Case "View Purlin Stays"
               _planViewForm.ViewPurlinStays = Not _planViewForm.ViewPurlinStays

           Case "View Snow Load Zones"
               _planViewForm.ViewSnowLoadZones = Not _planViewForm.ViewSnowLoadZones

           Case "Purlin Properties"
               If tkOption.AllowEdit Then
                   Dim collectionObject As Object = tkOption.CollectionObject
                   If Not collectionObject Is Nothing AndAlso collectionObject.GetType.ToString() = "Evriria.Solrorel.Design.Projects.BayPurlins" Then
                       Dim purlinItems As BayPurlins = CType(collectionObject, BayPurlins)
                       Dim purlinItem As BayPurlin = CType(tkOption.ItemObject, BayPurlin)
                       Dim propertiesForm As BayPurlinPropertiesForm = New BayPurlinPropertiesForm
                       ' The form is shown without blocking; the reference is kept so
                       ' _planViewForm_SelectionsChanged can point it at a new purlin while it is
                       ' visible.
                       propertiesForm.Show(Me, purlinItem)
                       _bayPurlinPropertiesForm = propertiesForm
                   End If
               End If
           ' Any other caption is matched against the tab page captions, which the menu lists as
           ' view items, and the matching page is selected.
           Case Else
               Dim viewPage As TabPage
               For Each viewPage In tab.TabPages
                   If viewPage.Text = CType(sender, MenuItem).Text Then
                       tab.SelectedTab = viewPage
                       Exit Sub
                   End If
               Next
       End Select
     End If
	
   End Sub

#End Region 'Event Handlers

#End Region 'TreeView

#Region "Tab Control"

   ''' <summary>
   ''' Adds the three tab pages in TabPages order and creates the three view forms, giving each one
   ''' this explorer. The forms are only placed into their pages in Form_Loaded.
   ''' </summary>
   Protected Overrides Sub InitializeTabControl()

     _tabPage1 = New TabPage("Plan View")
     tab.TabPages.Add(_tabPage1)
     _tabPage2 = New TabPage("Bays Along the Building View")
     tab.TabPages.Add(_tabPage2)
     _tabPage3 = New TabPage("Bays Across the Building View")
     tab.TabPages.Add(_tabPage3)

     _planViewForm = New PlanView
     _planViewForm.ProjectExplorer = Me

     _alongViewForm = New AlongView
     _alongViewForm.ProjectExplorer = Me

     _acrossViewForm = New AcrossView
     _acrossViewForm.ProjectExplorer = Me

   End Sub

   ''' <summary>
   ''' Refreshes the view on the newly selected page. Events are ignored until FormInitialization
   ''' sets _constructorExecuted, so any raised while the pages are being added do nothing.
   ''' </summary>
   Private Sub tab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tab.SelectedIndexChanged

     If Not _constructorExecuted Then Exit Sub

     Select Case tab.SelectedIndex
       Case TabPages.PlanView
         _planViewForm.UpdateView()
       Case TabPages.AlongView
         _alongViewForm.UpdateView()
       Case TabPages.AcrossView
         _acrossViewForm.UpdateView()
     End Select

   End Sub
#End Region 'Tab Control

#Region "Status Bar"

	''' <summary>
	''' Docks the progress bar at the right of the status bar, with a maximum of _statusMaximum.
	''' </summary>
	Protected Overrides Sub InitializeStatusBar()

		With stb
			.Text = ""
			.Height = 23
			.Controls.Add(pbr)
		End With
		With pbr
			.Location = New Point(stb.ClientRectangle.Width - (.Width + 16), 4)
			.Size = New Size(100, stb.ClientRectangle.Height - 6)
			.Dock = DockStyle.Right
			.Anchor = AnchorStyles.Right
			.Maximum = _statusMaximum
		End With

	End Sub

#Region "Event Handlers"

   Private Sub _project_LoadStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer)
     stb.Text = statusText
     pbr.Value = statusProgress
   End Sub

   Private Sub _project_SaveStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer)
     stb.Text = statusText
     pbr.Value = statusProgress
   End Sub

   ''' <summary>
   ''' Shows exchange-file import progress; statusProgress must lie between 0 and the progress
   ''' bar's maximum.
   ''' </summary>
   Private Sub _portalTransfer_ImportStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer) Handles _portalTransfer.ImportStatusUpdate
     stb.Text = statusText
     pbr.Value = statusProgress
   End Sub

   ''' <summary>
   ''' Shows exchange-file export progress on the same scale as import.
   ''' </summary>
   Private Sub _portalTransfer_ExportStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer) Handles _portalTransfer.ExportStatusUpdate
     stb.Text = statusText
     pbr.Value = statusProgress
   End Sub

#End Region 'Event Handlers

#End Region 'Status Bar

#Region "Form Initialization / Setup"

   ''' <summary>
   ''' Called from the constructor after InitializeComponent. It sizes the form to 90% of the
   ''' primary monitor; for example, 1920 x 1080 becomes 1728 x 972. The tab control gets 60% of
   ''' its parent's height and the tree 25% of its parent's width. It then loads the recent lists,
   ''' user settings and section tables, and creates the grids and reports. It reads _planViewForm
   ''' and the other views, so they must already exist when it runs.
   ''' </summary>
   Private Sub FormInitialization()
	
     With SystemInformation.PrimaryMonitorSize
       Me.Size = New Size(CInt(.Width * 0.9), CInt(.Height * 0.9))
     End With

     tab.Height = CInt(tab.Parent.ClientSize.Height * 0.6)
     tvw.Width = CInt(tvw.Parent.ClientSize.Width * 0.25)

     Me.StartPosition = FormStartPosition.CenterScreen
     Me.Text = APPLICATION_NAME

     _projects = New Evriria.Solrorel.Design.Projects.Projects()
     _projects.Load(_projectsPath)

     _portalTransfers = New PortalTransfers()
     _portalTransfers.Load(_portalTransfersPath, _transferSchemaPath)

     _portalTransfer = PortalTransfer.SharedInstance

     ApplicationSettings.SharedInstance.Import(_userSettingsPath, "")
     ' A missing setting falls back to "False"; CBool reads the "True" or "False" text written
     ' back when the form closes.
     _automaticDesignCalculations = CBool(ApplicationSettings.SharedInstance("AutomaticDesignCalculations", "False").Value)
	
     _sections = Evriria.Solrorel.Sections.Sections.SharedInstance
     _sections.Import(Application.StartupPath & "\" & "Sections.xml", "", Application.StartupPath & "\" & "WindUpliftLookUp.xml", "")

     _bayPurlinsGridForm = New BayPurlinsGrid()
     _snowLoadCasesGridForm = New SnowLoadCasesGrid()

     _buildingReport = New BuildingReport()
     _bayReport = New BayReport()
     _loadReport = New LoadReport()
     _siteReport = New SiteReport()
     _windLoadReports = New WindLoadReports()
     _dynamicWindPressuresReport = New DynamicWindPressuresReport()
     _externalWindPressureCoefficientsReport = New ExternalWindPressureCoEfficientsReport()
     _internalWindPressureCoefficientsReport = New InternalWindPressureCoEfficientsReport()
     _overallAppliedWindLoadsReport = New OverallAppliedWindLoadsReport()
     _snowReport = New SnowReport()
     _purlinReport = New PurlinReport()
     ' The purlin report is given all three views, and the drawing report the plan view.
     _purlinReport.PlanView = _planViewForm
     _purlinReport.AcrossView = _acrossViewForm
     _purlinReport.AlongView = _alongViewForm

     _planViewDrawingReport = New PlanViewDrawingReport()
     _planViewDrawingReport.PlanView = _planViewForm

     ' From here on, tab changes refresh the views. The explicit call after selecting the plan
     ' page refreshes it even when the selected page does not change.
     _constructorExecuted = True
     tab.SelectedTab = _tabPage1

     tab_SelectedIndexChanged(tab, New EventArgs())

   End Sub

   ''' <summary>
   ''' Runs Form_Loaded only on the first activation; the Static flag keeps its value between
   ''' calls, so later activations do nothing.
   ''' </summary>
   Private Sub ProjectExplorer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
     Static notFirstTime As Boolean
     If Not notFirstTime Then
       notFirstTime = True
       Form_Loaded()
     End If
   End Sub

   ''' <summary>
   ''' Places the views into their tab pages, creates the wizard pages, then checks the licence and
   ''' starts the new-project wizard. Failing the check, or cancelling the wizard, closes the form.
   ''' NewProject and SetupTreeView use the wizard pages, so they cannot run before this.
   ''' </summary>
   Private Sub Form_Loaded()

     _planViewForm.Show(_tabPage1)
     _alongViewForm.Show(_tabPage2)
     _acrossViewForm.Show(_tabPage3)

     _projectDetailsPage = New BuildingProjectWizardPage1()
     AddHandler _projectDetailsPage.StatusUpdate, AddressOf Project_StatusUpdate
     AddHandler _projectDetailsPage.IsDesignDirtyChanged, AddressOf Project_IsDesignDirtyChanged
     _buildingDimensionsPage = New BuildingProjectWizardPage2()
     _bayDimensionsPage = New BuildingProjectWizardPage3()
     _loadCombinationsPage = New BuildingProjectWizardPage4()
     _siteDetailsPage = New BuildingProjectWizardPage5()
     _dynamicWindPressuresPage = New BuildingProjectWizardPage6()
     _externalWindPressureCoefficientsPage = New BuildingProjectWizardPage7()
     _internalWindPressureCoefficientsPage = New BuildingProjectWizardPage8()
     _overallAppliedWindLoadsPage = New BuildingProjectWizardPage9()
     _snowLoadCasePage = New SnowLoadCasePage()

     If Not IsLicenced() Then
       Close()
     Else
			
       If NewProject() = False Then Close()
     End If

   End Sub

''' <summary>
''' Shows the licence dialog. Only OK counts as licensed; any exception is reported and treated
''' as unlicensed.
''' </summary>
Private Function IsLicenced() As Boolean
	Try
		Dim licenced As New LicenceForm
		Return (licenced.ShowDialog(Me) = DialogResult.OK)
	Catch ex As Exception
		MsgBox("Licence problem - Please contact Solrorel!" & vbCrLf & ex.Message)
		Return False
	End Try
End Function

#End Region 'Form Initialization

#Region "Key Press Event Handling"

   ''' <summary>
   ''' Keyboard shortcuts are routed through HandleToolBarButtonClick, so they obey the buttons'
   ''' enabled states; Escape closes the form. The function returns its default value of False, so
   ''' the key is still passed on for normal handling after the command runs. Ctrl+C and Ctrl+V are
   ''' used here for design calculations and print preview.
   ''' </summary>
   Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

     Select Case keyData
       Case Keys.Escape
         Close()
       Case Keys.Control Or Keys.N
         HandleToolBarButtonClick(ToolBarButtons.NewProject)
       Case Keys.Control Or Keys.O
         HandleToolBarButtonClick(ToolBarButtons.OpenProject)
       Case Keys.Control Or Keys.S
         HandleToolBarButtonClick(ToolBarButtons.SaveProject)
       Case Keys.Control Or Keys.I
         HandleToolBarButtonClick(ToolBarButtons.ImportProject)
       Case Keys.Control Or Keys.E
         HandleToolBarButtonClick(ToolBarButtons.ExportProject)
       Case Keys.Control Or Keys.P
         HandleToolBarButtonClick(ToolBarButtons.Print)
       Case Keys.Control Or Keys.V
         HandleToolBarButtonClick(ToolBarButtons.PrintPreview)
       Case Keys.Control Or Keys.U
         HandleToolBarButtonClick(ToolBarButtons.PrinterSetup)
       Case Keys.Control Or Keys.W
         HandleToolBarButtonClick(ToolBarButtons.OutputToWord)
       Case Keys.Control Or Keys.D
         HandleToolBarButtonClick(ToolBarButtons.OutputToWordDocument)
       Case Keys.Control Or Keys.M
         HandleToolBarButtonClick(ToolBarButtons.DesignOptimisation)
       Case Keys.Control Or Keys.C
         HandleToolBarButtonClick(ToolBarButtons.DesignCalculations)
     End Select

   End Function

#End Region 'Key Press Event Handling

#Region "Views - Event Handling"

#Region "Plan View"

   ''' <summary>
   ''' While the mouse moves over a visible drawing, shows the plan coordinates in millimetres,
   ''' plus run details when the graphic under the pointer belongs to a purlin.
   ''' </summary>
   Private Sub _planViewForm_StatusUpdate(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.StatusUpdateEventArgs) Handles _planViewForm.StatusUpdate

     Select Case e.Type
       Case StatusUpdateType.MouseMove
         With _planViewForm
           Dim statusText As String = ""
           If .dsu.SurfaceVisible Then
             Dim modelCoordinatesP3DR As Point3DR = .ToPoint3DR_OnModelPlan(e.Coordinates)
             statusText = String.Format("x: {0} mm, y: {1} mm", modelCoordinatesP3DR.X, modelCoordinatesP3DR.Y)
             If Not e.SelectedObject Is Nothing Then
               Dim interim As Object = e.SelectedObject.Tag
               If Not interim Is Nothing Then
                 Select Case interim.GetType().ToString()
                   Case "Evriria.Solrorel.Design.Projects.BayPurlin"
                     statusText = statusText & BayPurlinStatusSuffix(CType(interim, BayPurlin))
                 End Select
               End If
             End If
           End If
           stb.Text = statusText
         End With

     End Select
		
   End Sub

   ''' <summary>
   ''' Mirrors a plan view selection into the other two views and the tree. The first selected
   ''' graphic's Tag is the model object, and graphics for the same object in the other views are
   ''' selected if they are not selected already. A bay support maps to its bay, since supports
   ''' have no tree node, and a purlin also updates an open properties form. An empty selection
   ''' clears the other views.
   ''' </summary>
   Private Sub _planViewForm_SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs) Handles _planViewForm.SelectionsChanged

     If e.SelectedObjects(0) Is Nothing Then
       _alongViewForm.dsu.SelectedObject = Nothing
       _acrossViewForm.dsu.SelectedObject = Nothing
     Else
       Dim itemObject As Object = e.SelectedObjects(0).Tag
       If Not itemObject Is Nothing Then
         With _alongViewForm.dsu
           Dim obj As GraphicObject
           For Each obj In .DrawingObjects
             If obj.Tag Is itemObject AndAlso obj.Selected = False Then
               .SelectedObject = obj
               Exit For
             End If
           Next
         End With
         With _acrossViewForm.dsu
           Dim obj As GraphicObject
           For Each obj In .DrawingObjects
             If obj.Tag Is itemObject AndAlso obj.Selected = False Then
               .SelectedObject = obj
               Exit For
             End If
           Next
         End With

         Dim tvwItemObject As Object

         Select Case itemObject.GetType().ToString
           Case "Evriria.Solrorel.Design.Projects.BaySupport"
             tvwItemObject = CType(CType(CType(itemObject, BaySupport).Parent, BaySupports).Parent, Bay)
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             tvwItemObject = CType(itemObject, BayPurlin)
             If Not _bayPurlinPropertiesForm Is Nothing Then
               If _bayPurlinPropertiesForm.Visible Then
                 _bayPurlinPropertiesForm.SelectedBayPurlin = CType(itemObject, BayPurlin)
               End If
             End If
           Case Else
             tvwItemObject = itemObject
         End Select
			
         tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, tvwItemObject)

       End If
     End If

   End Sub

   ''' <summary>
   ''' Hovering over a graphic selects its node in the tree, with supports mapped to their bay as
   ''' in SelectionsChanged; the other views are not touched.
   ''' </summary>
   Private Sub _planViewForm_HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs) Handles _planViewForm.HighlightChanged

     If Not e.HighlightedObject Is Nothing Then
       Dim itemObject As Object = e.HighlightedObject.Tag
       If Not itemObject Is Nothing Then

         Dim tvwItemObject As Object

         Select Case itemObject.GetType().ToString
           Case "Evriria.Solrorel.Design.Projects.BaySupport"
             tvwItemObject = CType(CType(CType(itemObject, BaySupport).Parent, BaySupports).Parent, Bay)
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             tvwItemObject = CType(itemObject, BayPurlin)
           Case Else
             tvwItemObject = itemObject
         End Select
         tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, tvwItemObject)

       End If
     End If

   End Sub

   ''' <summary>
   ''' Runs while a graphic is dragged; e is passed by reference so the handler can correct the
   ''' drag point. A snow drift stores its new origin, rounded to whole millimetres, and redraws
   ''' its polygon. A purlin graphic at 0 or 180 degrees moves by the model Y, and at any other
   ''' angle by X. Every segment of the same run, in every bay, then has its graphic moved.
   ''' </summary>
   Private Sub _planViewForm_ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs) Handles _planViewForm.ObjectMoving

     If e.SelectedObject Is Nothing Then Exit Sub

     Dim itemObject As Object = e.SelectedObject.Tag
     If itemObject Is Nothing Then Exit Sub

     Select Case itemObject.GetType().ToString()
       Case "Evriria.Solrorel.Design.Projects.SnowLoadCase"
         Dim snowCase As SnowLoadCase = CType(itemObject, SnowLoadCase)

         Dim modelCoordinatesP3DR As Point3DR = _planViewForm.ToPoint3DR_OnModelPlan(e.DragPoint)
         ' CInt rounds to the nearest whole number, with halves going to the even neighbour:
         ' 1234.5 becomes 1234 and 1235.5 becomes 1236.
         Dim modelCoordinatesP3D As Point3D = New Point3D(CInt(modelCoordinatesP3DR.X), CInt(modelCoordinatesP3DR.Y), CInt(modelCoordinatesP3DR.Z))
         Dim driftGraphicsObject As SnowDriftPlanGraphic = CType(e.SelectedObject, SnowDriftPlanGraphic)
         With driftGraphicsObject
           Select Case driftGraphicsObject.DriftNumber
             Case 1
               snowCase.Drift1_Origin_mm = modelCoordinatesP3D
               .GraphicPolygon = _planViewForm.ToPolygon2DF_OnScreenPlan(snowCase.Drift1_PlanToPolygon2DF)
             Case 2
               snowCase.Drift2_Origin_mm = modelCoordinatesP3D
               .GraphicPolygon = _planViewForm.ToPolygon2DF_OnScreenPlan(snowCase.Drift2_PlanToPolygon2DF)
           End Select
         End With

         _snowLoadCasesGridForm.Refresh()
       Case "Evriria.Solrorel.Design.Projects.BayPurlin"
         Dim purlinItem As BayPurlin = CType(itemObject, BayPurlin)
         If e.SelectedObject.Rotation Mod 180 = 0 Then
           purlinItem.UpdatePurlinRun_PositionFromY(_planViewForm.ToPoint3DR_OnModelPlan(e.DragPoint).Y)
         Else
           purlinItem.UpdatePurlinRun_PositionFromX(_planViewForm.ToPoint3DR_OnModelPlan(e.DragPoint).X)
         End If
         Dim purlinItems As BayPurlins = CType(purlinItem.Parent, BayPurlins)
         Dim bayItem As Bay = CType(purlinItems.Parent, Bay)
         Dim bayItems As Bays = CType(bayItem.Parent, Bays)
         Dim startBayIndex As Integer = purlinItem.StartBayIndex
         Dim startPurlinID As String = purlinItem.StartPurlinID

         Dim drawingObject As GraphicObject
         For Each bayItem In bayItems
           For Each purlinItem In bayItem.BayPurlins
             With purlinItem
               ' The segments of one run share StartBayIndex and StartPurlinID. The search moves
               ' on to the next bay after the first match in each bay.
               If .StartBayIndex = startBayIndex AndAlso .StartPurlinID = startPurlinID Then
                 For Each drawingObject In _planViewForm.dsu.DrawingObjects
                   If drawingObject.Tag Is purlinItem Then
                     CType(drawingObject, PurlinPlanGraphic).SetPositionDetails( _
                         _planViewForm.ToPoint3DR_OnScreenPlan(.StartCoordinates_mm), _
                         _planViewForm.ToPoint3DR_OnScreenPlan(.EndCoordinates_mm), _
                         .CoverZoneOnPlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_planViewForm.ViewHeightF, _planViewForm.LeftMarginF, _planViewForm.BottomMarginF))
                     Exit For
                   End If
                 Next
                 Exit For
               End If
             End With
           Next
         Next

         With _planViewForm
           Dim modelCoordinatesP3DR As Point3DR = .ToPoint3DR_OnModelPlan(CType(e.SelectedObject, PurlinPlanGraphic).Position)
           ' purlinItem was reused as the loop variable above, so it is reset to the dragged
           ' purlin before the status text is built.
           purlinItem = CType(itemObject, BayPurlin)
           Dim statusText As String = String.Format("x: {0} mm, y: {1} mm", modelCoordinatesP3DR.X, modelCoordinatesP3DR.Y) & _
               BayPurlinStatusSuffix(purlinItem)
           stb.Text = statusText
           ' Writing the graphic's position back into the ByRef argument snaps the drag point to
           ' where the graphic now sits, rather than the raw pointer position.
           e.DragPoint = CType(e.SelectedObject, PurlinPlanGraphic).Position
         End With

         _bayPurlinsGridForm.Refresh()
     End Select

   End Sub

   ''' <summary>
   ''' Runs after a drag ends. For a moved snow drift with automatic calculations on, the full
   ''' design calculations run. For a moved purlin with automatic calculations on, SelectPurlins
   ''' reselects sections for its bay group. Otherwise the design is marked dirty, and for purlins
   ''' the graphics are also redrawn.
   ''' </summary>
   Private Sub _planViewForm_MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs) Handles _planViewForm.MoveComplete

     Cursor.Current = Cursors.WaitCursor

     If Not e.SelectedObjects(0) Is Nothing Then
       Dim interim As Object = e.SelectedObjects(0).Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Projects.SnowLoadCase"
             If _automaticDesignCalculations Then
               DesignCalculations()
             Else
               Project.SharedInstance.IsDesignDirty = True
             End If
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             If _automaticDesignCalculations Then
               SelectPurlins(CType(interim, BayPurlin))
             Else
               Project.SharedInstance.IsDesignDirty = True
               UpdateBayPurlinGraphics()
             End If
         End Select
       End If
     End If

     Cursor.Current = Cursors.Default

   End Sub

   ''' <summary>
   ''' Gives the plan drawing the same context menu as the selected tree node, built fresh on each
   ''' mouse down.
   ''' </summary>
   Private Sub _planViewForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _planViewForm.MouseDown
     Dim node As TreeNode = tvw.SelectedNode
     If Not node Is Nothing Then
       Dim interim As Object = node.Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
             _planViewForm.dsu.ContextMenu = TreeViewContextMenu(CType(interim, ToolkitOption))
         End Select
       End If
     End If
   End Sub

#End Region 'Plan View

#Region "Along View"

   ''' <summary>
   ''' The along-elevation counterpart of the plan status handler, reporting model Y and Z.
   ''' </summary>
   Private Sub _alongViewForm_StatusUpdate(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.StatusUpdateEventArgs) Handles _alongViewForm.StatusUpdate

     Select Case e.Type
       Case StatusUpdateType.MouseMove
         With _alongViewForm
           Dim statusText As String = ""
           If .dsu.SurfaceVisible Then
             Dim modelCoordinatesP3DR As Point3DR = .ToPoint3DR_OnModelAlong(e.Coordinates)
             statusText = String.Format("y: {0} mm, z: {1} mm", _
                 modelCoordinatesP3DR.Y, modelCoordinatesP3DR.Z)
             If Not e.SelectedObject Is Nothing Then
               Dim interim As Object = e.SelectedObject.Tag
               If Not interim Is Nothing Then
                 Select Case interim.GetType().ToString()
                   Case "Evriria.Solrorel.Design.Projects.BayPurlin"
                     statusText = statusText & BayPurlinStatusSuffix(CType(interim, BayPurlin))
                 End Select
               End If
             End If
           End If
           stb.Text = statusText
         End With

     End Select

   End Sub

   ''' <summary>
   ''' Mirrors an along view selection into the plan and across views and the tree, like the plan
   ''' view handler but without updating the properties form.
   ''' </summary>
   Private Sub _alongViewForm_SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs) Handles _alongViewForm.SelectionsChanged

     If e.SelectedObjects(0) Is Nothing Then
       _planViewForm.dsu.SelectedObject = Nothing
       _acrossViewForm.dsu.SelectedObject = Nothing
     Else
       Dim itemObject As Object = e.SelectedObjects(0).Tag
       If Not itemObject Is Nothing Then

         With _planViewForm.dsu
           Dim obj As GraphicObject
           For Each obj In .DrawingObjects
             If obj.Tag Is itemObject AndAlso obj.Selected = False Then
               .SelectedObject = obj
               Exit For
             End If
           Next
         End With

         With _acrossViewForm.dsu
           Dim obj As GraphicObject
           For Each obj In .DrawingObjects
             If obj.Tag Is itemObject AndAlso obj.Selected = False Then
               .SelectedObject = obj
               Exit For
             End If
           Next
         End With

         Dim tvwItemObject As Object

         Select Case itemObject.GetType().ToString
           Case "Evriria.Solrorel.Design.Projects.BaySupport"
             tvwItemObject = CType(CType(CType(itemObject, BaySupport).Parent, BaySupports).Parent, Bay)
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             tvwItemObject = CType(itemObject, BayPurlin)
           Case Else
             tvwItemObject = itemObject
         End Select
         tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, tvwItemObject)

       End If
     End If

   End Sub

   Private Sub _alongViewForm_HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs) Handles _alongViewForm.HighlightChanged

     If Not e.HighlightedObject Is Nothing Then
       Dim itemObject As Object = e.HighlightedObject.Tag
       If Not itemObject Is Nothing Then

         Dim tvwItemObject As Object

         Select Case itemObject.GetType().ToString
           Case "Evriria.Solrorel.Design.Projects.BaySupport"
             tvwItemObject = CType(CType(CType(itemObject, BaySupport).Parent, BaySupports).Parent, Bay)
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             tvwItemObject = CType(itemObject, BayPurlin)
           Case Else
             tvwItemObject = itemObject
         End Select
         tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, tvwItemObject)

       End If
     End If

   End Sub

   ''' <summary>
   ''' Handles an along-elevation drag. Purlins move by model Y only, and each segment's label
   ''' shows the distance rounded to whole millimetres; for example, 1234.6 gives "1235 mm".
   ''' Otherwise it follows the plan view handler.
   ''' </summary>
   Private Sub _alongViewForm_ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs) Handles _alongViewForm.ObjectMoving

     If e.SelectedObject Is Nothing Then Exit Sub

     Dim itemObject As Object = e.SelectedObject.Tag
     If itemObject Is Nothing Then Exit Sub

     Select Case itemObject.GetType().ToString()
       Case "Evriria.Solrorel.Design.Projects.BayPurlin"
         Dim purlinItem As BayPurlin = CType(itemObject, BayPurlin)
         purlinItem.UpdatePurlinRun_PositionFromY(_alongViewForm.ToPoint3DR_OnModelAlong(e.DragPoint).Y)
         Dim purlinItems As BayPurlins = CType(purlinItem.Parent, BayPurlins)
         Dim bayItem As Bay = CType(purlinItems.Parent, Bay)
         Dim bayItems As Bays = CType(bayItem.Parent, Bays)
         Dim startBayIndex As Integer = purlinItem.StartBayIndex
         Dim startPurlinID As String = purlinItem.StartPurlinID

         Dim drawingObject As GraphicObject
         For Each bayItem In bayItems
           For Each purlinItem In bayItem.BayPurlins
             With purlinItem
               If .StartBayIndex = startBayIndex AndAlso .StartPurlinID = startPurlinID Then
                 For Each drawingObject In _alongViewForm.dsu.DrawingObjects
                   If drawingObject.Tag Is purlinItem Then
                     CType(drawingObject, PurlinElevationGraphic).SetPositionDetails( _
                         _alongViewForm.ToPoint3DR_OnScreenAlong(.StartCoordinates_mm), _
                         _alongViewForm.ToPoint3DR_OnScreenAlong(.EndCoordinates_mm), _
                         String.Format("{0:0} mm", .DistanceFrom_mm), .BackOfWebOnLeft, .DimensionFromEavesOnSlope, .AlongElevationRotation_degrees)
                     Exit For
                   End If
                 Next
                 Exit For
               End If
             End With
           Next
         Next

         With _alongViewForm
           Dim modelCoordinatesP3DR As Point3DR = .ToPoint3DR_OnModelAlong(CType(e.SelectedObject, PurlinElevationGraphic).Position)
           purlinItem = CType(itemObject, BayPurlin)
           Dim statusText As String = String.Format("y: {0} mm, z: {1} mm", modelCoordinatesP3DR.Y, modelCoordinatesP3DR.Z) & _
               BayPurlinStatusSuffix(purlinItem)
           stb.Text = statusText
           e.DragPoint = CType(e.SelectedObject, PurlinElevationGraphic).Position
         End With

         _bayPurlinsGridForm.Refresh()
     End Select
   End Sub

   ''' <summary>
   ''' Works like the plan view move handler for purlins, but reacts only to purlins.
   ''' </summary>
   Private Sub _alongViewForm_MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs) Handles _alongViewForm.MoveComplete

     Cursor.Current = Cursors.WaitCursor

     If Not e.SelectedObjects(0) Is Nothing Then
       Dim interim As Object = e.SelectedObjects(0).Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             If _automaticDesignCalculations Then
               SelectPurlins(CType(interim, BayPurlin))
             Else
               Project.SharedInstance.IsDesignDirty = True
               UpdateBayPurlinGraphics()
             End If
         End Select
       End If
     End If

     Cursor.Current = Cursors.Default

   End Sub

   Private Sub _alongViewForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _alongViewForm.MouseDown
     Dim node As TreeNode = tvw.SelectedNode
     If Not node Is Nothing Then
       Dim interim As Object = node.Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
             _alongViewForm.dsu.ContextMenu = TreeViewContextMenu(CType(interim, ToolkitOption))
         End Select
       End If
     End If
   End Sub

#End Region 'Along View

#Region "Across View"

   ''' <summary>
   ''' The across-elevation counterpart, reporting model X and Z.
   ''' </summary>
   Private Sub _acrossViewForm_StatusUpdate(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.StatusUpdateEventArgs) Handles _acrossViewForm.StatusUpdate

     Select Case e.Type
       Case StatusUpdateType.MouseMove
         With _acrossViewForm
           Dim statusText As String = ""
           If .dsu.SurfaceVisible Then
             Dim modelCoordinatesP3DR As Point3DR = .ToPoint3DR_OnModelAcross(e.Coordinates)
             statusText = String.Format("x: {0} mm, z: {1} mm", _
                 modelCoordinatesP3DR.X, modelCoordinatesP3DR.Z)
             If Not e.SelectedObject Is Nothing Then
               Dim interim As Object = e.SelectedObject.Tag
               If Not interim Is Nothing Then
                 Select Case interim.GetType().ToString()
                   Case "Evriria.Solrorel.Design.Projects.BayPurlin"
                     statusText = statusText & BayPurlinStatusSuffix(CType(interim, BayPurlin))
                 End Select
               End If
             End If
           End If
           stb.Text = statusText
         End With

     End Select

   End Sub

   ''' <summary>
   ''' Mirrors an across view selection into the plan and along views and the tree.
   ''' </summary>
   Private Sub _acrossViewForm_SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs) Handles _acrossViewForm.SelectionsChanged

     If e.SelectedObjects(0) Is Nothing Then
       _planViewForm.dsu.SelectedObject = Nothing
       _alongViewForm.dsu.SelectedObject = Nothing
     Else
       Dim itemObject As Object = e.SelectedObjects(0).Tag
       If Not itemObject Is Nothing Then

         With _planViewForm.dsu
           Dim obj As GraphicObject
           For Each obj In .DrawingObjects
             If obj.Tag Is itemObject AndAlso obj.Selected = False Then
               .SelectedObject = obj
               Exit For
             End If
           Next
         End With

         With _alongViewForm.dsu
           Dim obj As GraphicObject
           For Each obj In .DrawingObjects
             If obj.Tag Is itemObject AndAlso obj.Selected = False Then
               .SelectedObject = obj
               Exit For
             End If
           Next
         End With

         Dim tvwItemObject As Object

         Select Case itemObject.GetType().ToString
           Case "Evriria.Solrorel.Design.Projects.BaySupport"
             tvwItemObject = CType(CType(CType(itemObject, BaySupport).Parent, BaySupports).Parent, Bay)
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             tvwItemObject = CType(itemObject, BayPurlin)
           Case Else
             tvwItemObject = itemObject
         End Select
         tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, tvwItemObject)

       End If
     End If

   End Sub

   Private Sub _acrossViewForm_HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs) Handles _acrossViewForm.HighlightChanged

     If Not e.HighlightedObject Is Nothing Then
       Dim itemObject As Object = e.HighlightedObject.Tag
       If Not itemObject Is Nothing Then

         Dim tvwItemObject As Object

         Select Case itemObject.GetType().ToString
           Case "Evriria.Solrorel.Design.Projects.BaySupport"
             tvwItemObject = CType(CType(CType(itemObject, BaySupport).Parent, BaySupports).Parent, Bay)
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             tvwItemObject = CType(itemObject, BayPurlin)
           Case Else
             tvwItemObject = itemObject
         End Select
         tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, tvwItemObject)

       End If
     End If

   End Sub

   ''' <summary>
   ''' Handles an across-elevation drag. Purlins move by model X only, and their graphics use the
   ''' across rotation.
   ''' </summary>
   Private Sub _acrossViewForm_ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs) Handles _acrossViewForm.ObjectMoving

     If e.SelectedObject Is Nothing Then Exit Sub

     Dim itemObject As Object = e.SelectedObject.Tag
     If itemObject Is Nothing Then Exit Sub

     Select Case itemObject.GetType().ToString()
       Case "Evriria.Solrorel.Design.Projects.BayPurlin"
         Dim purlinItem As BayPurlin = CType(itemObject, BayPurlin)
         purlinItem.UpdatePurlinRun_PositionFromX(_acrossViewForm.ToPoint3DR_OnModelAcross(e.DragPoint).X)
         Dim purlinItems As BayPurlins = CType(purlinItem.Parent, BayPurlins)
         Dim bayItem As Bay = CType(purlinItems.Parent, Bay)
         Dim bayItems As Bays = CType(bayItem.Parent, Bays)
         Dim startBayIndex As Integer = purlinItem.StartBayIndex
         Dim startPurlinID As String = purlinItem.StartPurlinID

         Dim drawingObject As GraphicObject
         For Each bayItem In bayItems
           For Each purlinItem In bayItem.BayPurlins
             With purlinItem
               If .StartBayIndex = startBayIndex AndAlso .StartPurlinID = startPurlinID Then
                 For Each drawingObject In _acrossViewForm.dsu.DrawingObjects
                   If drawingObject.Tag Is purlinItem Then
                     CType(drawingObject, PurlinElevationGraphic).SetPositionDetails( _
                         _acrossViewForm.ToPoint3DR_OnScreenAcross(.StartCoordinates_mm), _
                         _acrossViewForm.ToPoint3DR_OnScreenAcross(.EndCoordinates_mm), _
                         String.Format("{0:0} mm", .DistanceFrom_mm), .BackOfWebOnLeft, .DimensionFromEavesOnSlope, .AcrossElevationRotation_degrees)
                     Exit For
                   End If
                 Next
                 Exit For
               End If
             End With
           Next
         Next

         With _acrossViewForm
           Dim modelCoordinatesP3DR As Point3DR = .ToPoint3DR_OnModelAcross(CType(e.SelectedObject, PurlinElevationGraphic).Position)
           purlinItem = CType(itemObject, BayPurlin)
           Dim statusText As String = String.Format("x: {0} mm, z: {1} mm", modelCoordinatesP3DR.X, modelCoordinatesP3DR.Z) & _
               BayPurlinStatusSuffix(purlinItem)
           stb.Text = statusText
           e.DragPoint = CType(e.SelectedObject, PurlinElevationGraphic).Position
         End With

         _bayPurlinsGridForm.Refresh()
     End Select

   End Sub

   Private Sub _acrossViewForm_MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs) Handles _acrossViewForm.MoveComplete

     Cursor.Current = Cursors.WaitCursor

     If Not e.SelectedObjects(0) Is Nothing Then
       Dim interim As Object = e.SelectedObjects(0).Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Projects.BayPurlin"
             If _automaticDesignCalculations Then
               SelectPurlins(CType(interim, BayPurlin))
             Else
               Project.SharedInstance.IsDesignDirty = True
               UpdateBayPurlinGraphics()
             End If
         End Select
       End If
     End If

     Cursor.Current = Cursors.Default

   End Sub

   Private Sub _acrossViewForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _acrossViewForm.MouseDown
     Dim node As TreeNode = tvw.SelectedNode
     If Not node Is Nothing Then
       Dim interim As Object = node.Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
             _acrossViewForm.dsu.ContextMenu = TreeViewContextMenu(CType(interim, ToolkitOption))
         End Select
       End If
     End If
   End Sub

#End Region 'Across View

#End Region 'Views - Event Handling

#Region "Special Controls - Event Handling"

   ''' <summary>
   ''' The grids use the selected node's context menu, like the views do.
   ''' </summary>
   Private Sub _snowLoadCasesGridForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _snowLoadCasesGridForm.MouseDown
     Dim node As TreeNode = tvw.SelectedNode
     If Not node Is Nothing Then
       Dim interim As Object = node.Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
             _snowLoadCasesGridForm.dgr.ContextMenu = TreeViewContextMenu(CType(interim, ToolkitOption))
         End Select
       End If
     End If

   End Sub

   Private Sub _bayPurlinsGridForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _bayPurlinsGridForm.MouseDown
     Dim node As TreeNode = tvw.SelectedNode
     If Not node Is Nothing Then
       Dim interim As Object = node.Tag
       If Not interim Is Nothing Then
         Select Case interim.GetType().ToString()
           Case "Evriria.Solrorel.Design.Windows.Forms.ToolkitOption"
             _bayPurlinsGridForm.dgr.ContextMenu = TreeViewContextMenu(CType(interim, ToolkitOption))
         End Select
       End If
     End If

   End Sub
   
   ''' <summary>
   ''' Reacts to an edited grid cell by its column name. A new distance reselects sections for the
   ''' bay group when automatic calculations are on; otherwise it marks the design dirty and
   ''' redraws. The selection, rafter stay and restraint columns only redraw the purlin graphics.
   ''' The visible view is refreshed in every case, including for columns not listed.
   ''' </summary>
   Private Sub _bayPurlinsGridForm_GridValueChanged(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Windows.Forms.GridValueChangedEventArgs) Handles _bayPurlinsGridForm.GridValueChanged

     Cursor.Current = Cursors.WaitCursor

     Select Case e.ColumnName
       Case "dgcDistance"
         ' New distance from eaves/apex
         If _automaticDesignCalculations Then
           SelectPurlins(e.BayPurlin)
         Else
           Project.SharedInstance.IsDesignDirty = True
           _bayPurlinsGridForm.Refresh()
           UpdateBayPurlinGraphics()
         End If
       Case "dgcSelected"
         ' Something has been selected / de-selected so need to update
         _bayPurlinsGridForm.Refresh()
         UpdateBayPurlinGraphics()
       Case "dgcRafterStay"
         ' Something has been selected / de-selected so need to update
         UpdateBayPurlinGraphics()
       Case "dgcSelectedNumberOfRestraintsA", "dgcSelectedNumberOfRestraintsB"
         ' Something has been set / unset so need to update
         UpdateBayPurlinGraphics()
       Case Else
         ' No changes, nothing to update
     End Select

     Select Case tab.SelectedIndex
       Case TabPages.PlanView
         _planViewForm.UpdateView()
       Case TabPages.AlongView
         _alongViewForm.UpdateView()
       Case TabPages.AcrossView
         _acrossViewForm.UpdateView()
     End Select

     Cursor.Current = Cursors.Default

   End Sub

   ''' <summary>
   ''' Refreshes the window for a new or changed project. It sets the caption from the file name,
   ''' enables Save, and enables Export only when the project has an exchange-file path. It then
   ''' rebuilds the tree and all three views, passing isNewDesign to each view's SetupView.
   ''' </summary>
   Private Sub ProjectChanged(ByVal isNewDesign As Boolean)
	
     Dim projectTitle As String = "New Project"
     If Not Project.SharedInstance Is Nothing AndAlso Project.SharedInstance.ProjectPath.Length <> 0 Then projectTitle = System.IO.Path.GetFileName(Project.SharedInstance.ProjectPath)
     Me.Text = projectTitle & " - " & APPLICATION_NAME

     With tbr
       ' Buttons 2 and 5 are SaveProject and ExportProject in ToolBarButtons.
       .Buttons(2).Enabled = True
       .Buttons(5).Enabled = (Not Project.SharedInstance.PortalTransferPath.Length = 0)
     End With

     SetupTreeView()
     _planViewForm.SetupView(isNewDesign)
     _alongViewForm.SetupView(isNewDesign)
     _acrossViewForm.SetupView(isNewDesign)

   End Sub

   ''' <summary>
   ''' Rebuilds the frame subtree that contains the given purlin collection, then refreshes the
   ''' grid and all views. The frame node is found by its "Frame n" caption, and AfterSelect is
   ''' suppressed while its children are rebuilt. When a start purlin is given, the first matching
   ''' "Purlin Run n" node under the frame is selected. Any exception while finding it is ignored,
   ''' and the selection is left as it is.
   ''' </summary>
   Public Sub UpdatePurlins(ByVal bayPurlins As BayPurlins, ByVal startBayPurlin As BayPurlin)
	
     Dim bayItem As Bay = CType(bayPurlins.Parent, Bay)
     Dim bayItems As Bays = CType(bayItem.Parent, Bays)
     Dim frameBays As BuildingBays = CType(bayItems.Parent, BuildingBays)
     Dim frame As BuildingDimensionsFrame = CType(frameBays.Parent, BuildingDimensionsFrame)

     Dim node As TreeNode = NodeFromText(tvw.Nodes, "Frame " & frame.FrameNumber.ToString())

     _skipTreeviewEvent_AfterSelect = True
		
     SetupBayNodes(frame.FrameNumber, node)
		
     _skipTreeviewEvent_AfterSelect = False

     If Not startBayPurlin Is Nothing Then
       Try
         tvw.SelectedNode = NodeFromText(node.Nodes, "Purlin Run " & startBayPurlin.PurlinRunNumber.ToString())
       Catch ex As Exception

       End Try
     End If

     _bayPurlinsGridForm.UpdateGrid()

     _planViewForm.SetupView()
     _alongViewForm.SetupView()
     _acrossViewForm.SetupView()

   End Sub

   ''' <summary>
   ''' Removes every segment of the run that the given purlin belongs to, at most one per bay,
   ''' across the whole bay collection. Segments are identified by StartBayIndex and StartPurlinID.
   ''' A bay with no segment of the run keeps the -1 marker and is skipped. The tree is not updated
   ''' here; the delete command calls UpdatePurlins afterwards.
   ''' </summary>
   Public Sub DeletePurlinRun(ByVal bayPurlins As BayPurlins, ByVal selectedBayPurlin As BayPurlin)
			
     Dim bayItem As Bay = CType(bayPurlins.Parent, Bay)
     Dim bayItems As Bays = CType(bayItem.Parent, Bays)
		
     Dim purlinIndex As Integer
     Dim startBayIndex As Integer = selectedBayPurlin.StartBayIndex
     Dim startPurlinID As String = selectedBayPurlin.StartPurlinID
		
     For Each bayItem In bayItems
       purlinIndex = -1
       For Each purlinItem As BayPurlin In bayItem.BayPurlins
         If purlinItem.StartBayIndex = startBayIndex AndAlso purlinItem.StartPurlinID = startPurlinID Then
           purlinIndex = purlinItem.Index
           Exit For
         End If
       Next
       If purlinIndex <> -1 Then bayItem.BayPurlins.RemoveAt(purlinIndex)
     Next
	
   End Sub

#Region "Event Handlers"

   ''' <summary>
   ''' Shows progress text and a value on the 0 to 1000 scale. DoEvents lets the status bar repaint
   ''' during long work on the UI thread.
   ''' </summary>
   Private Sub Project_StatusUpdate(ByVal sender As Object, ByVal e As Project.StatusUpdateEventArgs)
     stb.Text = e.StatusText
     pbr.Value = e.ProgressValue
     Application.DoEvents()

     Cursor.Current = Cursors.WaitCursor

   End Sub

   ''' <summary>
   ''' Selecting a row in the bay purlin grid selects that purlin's tree node, which then
   ''' highlights it in the views through tvw_AfterSelect.
   ''' </summary>
   Private Sub _bayPurlinsGridForm_SelectedBayPurlinChanged(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Windows.Forms.BayPurlinsGrid.SelectedBayPurlinChangedEventArgs) Handles _bayPurlinsGridForm.SelectedBayPurlinChanged
	
     If Not e.SelectedBayPurlin Is Nothing Then tvw.SelectedNode = NodeFromToolkitOptionItemObject(tvw.Nodes, e.SelectedBayPurlin)

   End Sub

   ''' <summary>
   ''' Brings every purlin graphic in the three views into line with its BayPurlin. When the
   ''' purlin's selected section name differs from the one the graphic draws, the full section
   ''' geometry is passed as well; otherwise only position, failure state and the other display
   ''' details are updated. The form's own Tag property serves as the loop variable, so afterwards
   ''' it holds the last tag it was set to. Only the visible view is refreshed at the end.
   ''' </summary>
   Private Sub UpdateBayPurlinGraphics()

     Dim purlinItem As BayPurlin
     Dim purlinSection As MultibeamSection

     Dim elevationViewPurlinElevationGraphic As PurlinElevationGraphic
     Dim planViewPurlinElevationGraphic As PurlinPlanGraphic
     Dim sectionName As String

     Dim drawingObject As GraphicObject
     Dim alongElevationViewDrawingObject As GraphicObject
     Dim acrossElevationViewDrawingObject As GraphicObject

     For Each drawingObject In _planViewForm.dsu.DrawingObjects
       Tag = drawingObject.Tag
       If Not Tag Is Nothing AndAlso Tag.GetType().ToString() = "Evriria.Solrorel.Design.Projects.BayPurlin" Then
         purlinItem = CType(Tag, BayPurlin)
         planViewPurlinElevationGraphic = CType(drawingObject, PurlinPlanGraphic)
         With planViewPurlinElevationGraphic
           sectionName = purlinItem.SelectedSectionName
           If sectionName <> .SectionName Then
             purlinSection = purlinItem.SelectedSection
             .SetProperties(_planViewForm.ToPoint3DR_OnScreenPlan(purlinItem.StartCoordinates_mm), _
                     _planViewForm.ToPoint3DR_OnScreenPlan(purlinItem.EndCoordinates_mm), _
                     purlinItem.SectionFailed, _
                     purlinItem.CoverZoneOnPlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_planViewForm.ViewHeightF, _planViewForm.LeftMarginF, _planViewForm.BottomMarginF), _
                     sectionName, _
                     CSng(purlinSection.SectionDepth_mm), _
                     purlinSection.FlangeWidth_mm, _
                     purlinSection.MiddleWebHeight_mm, _
                     purlinSection.OverallGaugeThickness_mm, _
                     purlinSection.LipWidth_mm, _
                     purlinSection.LipHeight_mm, _
                     purlinSection.WebArcRadiusOuter_mm, _
                     purlinSection.WebArcRadiusInner_mm, _
                     purlinSection.FlangeArcRadiusOuter_mm, _
                     purlinSection.FlangeArcRadiusInner_mm, _
                     purlinSection.WebIndent_mm, _
                     purlinSection.OuterWebHeight_mm, _
                     purlinItem.IsPurlinInStartBay, _
                     purlinItem.RafterStay, _
                     purlinItem.SelectedNumberOfRestraintsA, _
                     purlinItem.SelectedNumberOfRestraintsB, _
                     purlinItem.SpanType, _
                     purlinItem.MultibeamSectionKey, _
                     purlinItem.SectionColor)
           Else
             .SetProperties(_planViewForm.ToPoint3DR_OnScreenPlan(purlinItem.StartCoordinates_mm), _
                     _planViewForm.ToPoint3DR_OnScreenPlan(purlinItem.EndCoordinates_mm), _
                     purlinItem.SectionFailed, _
                     purlinItem.CoverZoneOnPlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_planViewForm.ViewHeightF, _planViewForm.LeftMarginF, _planViewForm.BottomMarginF), _
                     purlinItem.IsPurlinInStartBay, _
                     purlinItem.RafterStay, _
                     purlinItem.SelectedNumberOfRestraintsA, _
                     purlinItem.SelectedNumberOfRestraintsB, _
                     purlinItem.SpanType, _
                     purlinItem.MultibeamSectionKey, _
                     purlinItem.SectionColor)
           End If
         End With
       End If
     Next
		
     For Each alongElevationViewDrawingObject In _alongViewForm.dsu.DrawingObjects
       Tag = alongElevationViewDrawingObject.Tag
       If Not Tag Is Nothing AndAlso Tag.GetType().ToString() = "Evriria.Solrorel.Design.Projects.BayPurlin" Then
         purlinItem = CType(Tag, BayPurlin)
         elevationViewPurlinElevationGraphic = CType(alongElevationViewDrawingObject, PurlinElevationGraphic)
         With elevationViewPurlinElevationGraphic
           sectionName = purlinItem.SelectedSectionName
           If sectionName <> .SectionName Then
             purlinSection = purlinItem.SelectedSection
             .SetProperties(_alongViewForm.ToPoint3DR_OnScreenAlong(purlinItem.StartCoordinates_mm), _
                   _alongViewForm.ToPoint3DR_OnScreenAlong(purlinItem.EndCoordinates_mm), _
                   purlinItem.AlongElevationRotation_degrees, _
                   String.Format("{0:0} mm", purlinItem.DistanceFrom_mm), _
                   purlinItem.BackOfWebOnLeft, _
                   purlinItem.DimensionFromEavesOnSlope, _
                   purlinItem.SectionFailed, _
                   sectionName, _
                   CSng(purlinSection.SectionDepth_mm), _
                   purlinSection.FlangeWidth_mm, _
                   purlinSection.MiddleWebHeight_mm, _
                   purlinSection.OverallGaugeThickness_mm, _
                   purlinSection.LipWidth_mm, _
                   purlinSection.LipHeight_mm, _
                   purlinSection.WebArcRadiusOuter_mm, _
                   purlinSection.WebArcRadiusInner_mm, _
                   purlinSection.FlangeArcRadiusOuter_mm, _
                   purlinSection.FlangeArcRadiusInner_mm, _
                   purlinSection.WebIndent_mm, _
                   purlinSection.OuterWebHeight_mm)
           Else
             .SetProperties(_alongViewForm.ToPoint3DR_OnScreenAlong(purlinItem.StartCoordinates_mm), _
                   _alongViewForm.ToPoint3DR_OnScreenAlong(purlinItem.EndCoordinates_mm), _
                   purlinItem.AlongElevationRotation_degrees, _
                   String.Format("{0:0} mm", purlinItem.DistanceFrom_mm), _
                   purlinItem.BackOfWebOnLeft, _
                   purlinItem.DimensionFromEavesOnSlope, _
                   purlinItem.SectionFailed)
           End If
         End With
       End If
     Next
		
     For Each acrossElevationViewDrawingObject In _acrossViewForm.dsu.DrawingObjects
       Tag = acrossElevationViewDrawingObject.Tag
       If Not Tag Is Nothing AndAlso Tag.GetType().ToString() = "Evriria.Solrorel.Design.Projects.BayPurlin" Then
         purlinItem = CType(Tag, BayPurlin)
         elevationViewPurlinElevationGraphic = CType(acrossElevationViewDrawingObject, PurlinElevationGraphic)
         With elevationViewPurlinElevationGraphic
           sectionName = purlinItem.SelectedSectionName
           If sectionName <> .SectionName Then
             purlinSection = purlinItem.SelectedSection
             .SetProperties(_acrossViewForm.ToPoint3DR_OnScreenAcross(purlinItem.StartCoordinates_mm), _
                     _acrossViewForm.ToPoint3DR_OnScreenAcross(purlinItem.EndCoordinates_mm), _
                     purlinItem.AcrossElevationRotation_degrees, _
                     String.Format("{0:0} mm", purlinItem.DistanceFrom_mm), _
                     purlinItem.BackOfWebOnLeft, _
                     purlinItem.DimensionFromEavesOnSlope, _
                     purlinItem.SectionFailed, _
                     sectionName, _
                     CSng(purlinSection.SectionDepth_mm), _
                     purlinSection.FlangeWidth_mm, _
                     purlinSection.MiddleWebHeight_mm, _
                     purlinSection.OverallGaugeThickness_mm, _
                     purlinSection.LipWidth_mm, _
                     purlinSection.LipHeight_mm, _
                     purlinSection.WebArcRadiusOuter_mm, _
                     purlinSection.WebArcRadiusInner_mm, _
                     purlinSection.FlangeArcRadiusOuter_mm, _
                     purlinSection.FlangeArcRadiusInner_mm, _
                     purlinSection.WebIndent_mm, _
                     purlinSection.OuterWebHeight_mm)
           Else
             .SetProperties(_acrossViewForm.ToPoint3DR_OnScreenAcross(purlinItem.StartCoordinates_mm), _
                     _acrossViewForm.ToPoint3DR_OnScreenAcross(purlinItem.EndCoordinates_mm), _
                     purlinItem.AcrossElevationRotation_degrees, _
                     String.Format("{0:0} mm", purlinItem.DistanceFrom_mm), _
                     purlinItem.BackOfWebOnLeft, _
                     purlinItem.DimensionFromEavesOnSlope, _
                     purlinItem.SectionFailed)
           End If
         End With
       End If
     Next

     Select Case tab.SelectedIndex
       Case TabPages.PlanView
         _planViewForm.UpdateView()
       Case TabPages.AlongView
         _alongViewForm.UpdateView()
       Case TabPages.AcrossView
         _acrossViewForm.UpdateView()
     End Select

   End Sub

   ''' <summary>
   ''' Saves the automatic-calculation flag as "True" or "False" text to the per-user settings
   ''' file.
   ''' </summary>
   Private Sub ProjectExplorer_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		
     ApplicationSettings.SharedInstance("AutomaticDesignCalculations").Value = _automaticDesignCalculations.ToString()
     ApplicationSettings.SharedInstance.Export(_userSettingsPath)

   End Sub

   ''' <summary>
   ''' Reselects sections for every purlin in the same bay collection as the given one, not only
   ''' the moved purlin, with the form disabled. Progress spreads 1000 evenly over the bays, then
   ''' over each bay's purlins; with 4 bays, a bay of 5 purlins advances 50 per purlin. A bay with
   ''' no purlins adds nothing, so the running total can finish below 1000; the bar is set to full
   ''' at the end. The parameter is reused as the loop variable.
   ''' </summary>
   Private Sub SelectPurlins(ByVal purlinItem As BayPurlin)

     Me.Enabled = False

     Dim bayItem As Bay
     Dim bayStep As Single
     Dim purlinItems As BayPurlins = CType(purlinItem.Parent, BayPurlins)
     bayItem = CType(purlinItems.Parent, Bay)
     Dim bayItems As Bays = CType(bayItem.Parent, Bays)

     Dim bayCount As Integer
     Dim proportionalTotalProgress As Single = 0
     bayStep = 1000            ' The Project_StatusUpdate sub expects a value between 0 - 1000
     bayCount = bayItems.Count
     If bayCount <> 0 Then bayStep /= bayCount

     Dim purlinCount As Integer
     Dim bayPurlinsStep As Single

     For Each bayItem In bayItems
       bayPurlinsStep = bayStep
       purlinCount = bayItem.BayPurlins.Count
       If purlinCount <> 0 Then bayPurlinsStep /= purlinCount
       For Each purlinItem In bayItem.BayPurlins
         proportionalTotalProgress = proportionalTotalProgress + bayPurlinsStep
         Project_StatusUpdate(Me, New Project.StatusUpdateEventArgs(String.Format("Updating Section: Bay {0}, Purlin Run {1}", bayItem.BayNumber, purlinItem.PurlinRunNumber), CInt(proportionalTotalProgress)))
         purlinItem.SelectSection()
       Next
     Next

     _bayPurlinsGridForm.Refresh()
     UpdateBayPurlinGraphics()

     Project.SharedInstance.IsDesignDirty = False

     pbr.Value = _statusMaximum
     stb.Text = "Update complete"
     Me.Enabled = True

   End Sub

   ''' <summary>
   ''' Keeps the Design Calculations button enabled exactly while the design is dirty.
   ''' </summary>
   Private Sub Project_IsDesignDirtyChanged(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Projects.Project.IsDesignDirtyChangedEventArgs)
     tbr.Buttons(ToolBarButtons.DesignCalculations).Enabled = e.NewValue
   End Sub
#End Region 'Event Handlers

#Region "Status string creation routines"

   ''' <summary>
   ''' Builds the status suffix: the bay holding span A, the run number, then both slope distances,
   ''' with the distance the run is measured from first. For example, 1500.4 from the eaves and
   ''' 2999.6 from the apex gives ", Bay: 2, Purlin Run: 3, Distance from Eaves: 1500 mm, Distance
   ''' from Apex: 3000 mm". Other distance types give an empty string.
   ''' </summary>
   Private Function BayPurlinStatusSuffix(ByVal purlinItem As BayPurlin) As String
     Select Case purlinItem.DistanceFromType
       Case BayPurlin.DistanceFromTypes.ApexToEavesOnSlope
         Return String.Format(", Bay: {0}, Purlin Run: {1}, Distance from Apex: {2:0} mm, Distance from Eaves: {3:0} mm", _
             purlinItem.SpanABay.BayNumber, purlinItem.PurlinRunNumber, purlinItem.DistanceFrom_mm, purlinItem.DistanceFromEavesOnSlope_mm)
       Case BayPurlin.DistanceFromTypes.EavesToApexOnSlope
         Return String.Format(", Bay: {0}, Purlin Run: {1}, Distance from Eaves: {2:0} mm, Distance from Apex: {3:0} mm", _
             purlinItem.SpanABay.BayNumber, purlinItem.PurlinRunNumber, purlinItem.DistanceFrom_mm, purlinItem.DistanceFromApexOnSlope_mm)
       Case Else
         Return ""
     End Select
   End Function

#End Region 'Status string creation routines

#Region "Logging"

   ''' <summary>
   ''' Appends a timestamped line to a per-user, per-day log file in the entry assembly's folder;
   ''' the file is opened and closed on every call.
   ''' </summary>
   Private Sub Log(ByVal logText As String)
     Dim logWriter As IO.StreamWriter = New IO.StreamWriter(ApplicationStartupPath() & "\" & System.Environment.UserName & " " & Now.ToString("yyyy-MM-dd") & ".log", True)
     logWriter.WriteLine(Now.ToString & " : " & logText)
     logWriter.Close()
   End Sub

   ''' <summary>
   ''' Returns the folder of the entry assembly's file.
   ''' </summary>
   Private Function ApplicationStartupPath() As String
     Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)
   End Function

#End Region 'Logging

#End Region

 End Class
