Option Strict On
Option Explicit On 

Imports System
Imports System.IO
Imports System.Windows.Forms

Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Links.Fastrak
Imports Evriria.Windows.Forms

#Region " BuildingProjectWizardPage1 - Class "

Partial Public Class BuildingProjectWizardPage1
    Inherits WizardPageFormBase


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' The Handler for major events occuring during project calculation, such as
    ''' the production of a current set of member results for a project
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Event StatusUpdate(ByVal sender As Object, ByVal e As Projects.Project.StatusUpdateEventArgs)

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Raises the status update event.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="Evriria.Solrorel.Design.Projects.Project.StatusUpdateEventArgs"/> 
    ''' instance containing the event data.</param>
    ''' -----------------------------------------------------------------------------
    Protected Sub OnStatusUpdate(ByVal sender As Object, ByVal e As Projects.Project.StatusUpdateEventArgs)

        ' The sender is passed on unchanged, so a listener receives the object that raised the
        ' project's event, not this page. Project_StatusUpdate is the only caller.
        RaiseEvent StatusUpdate(sender, e)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' The Handler for significant changes to the design so that the user can be 
    ''' prompted to save the design. These changes include adding/removing a spacename
    ''' and recalculating a set of member results
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Event IsDesignDirtyChanged(ByVal sender As Object, ByVal e As Projects.Project.IsDesignDirtyChangedEventArgs)

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Raises the is design dirty changed event.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="Evriria.Solrorel.Design.Projects.Project.IsDesignDirtyChangedEventArgs"/> 
    ''' instance containing the event data.</param>
    ''' -----------------------------------------------------------------------------
    Protected Sub OnIsDesignDirtyChanged( _
        ByVal sender As Object, _
        ByVal e As Projects.Project.IsDesignDirtyChangedEventArgs)

        ' Works like OnStatusUpdate: Project_IsDesignDirtyChanged forwards the project's
        ' dirty-state changes here with the original sender and arguments.
        RaiseEvent IsDesignDirtyChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Headers of known project files. The Load handler fills it from _projectsPath, and
    ''' OpenProjectDialog adds a header and then saves the whole collection back to the same
    ''' path.
    ''' </summary>
    Private _projects As Projects.Projects
    Private _projectsPath As String

    ''' <summary>
    ''' Headers of imported transfer files, handled like _projects. It is loaded together with
    ''' the schema path and saved after OpenImportDialog adds an entry.
    ''' </summary>
    Private _portalTransfers As PortalTransfers
    Private _portalTransfersPath As String
    ''' <summary>
    ''' Schema path handed to every load and import of transfer data, for both the list and the
    ''' shared PortalTransfer.
    ''' </summary>
    Private _transferSchemaPath As String

    ''' <summary>
    ''' Working header for the current choice. DisplayProjectInformation copies the selected
    ''' item's header into it, and the TextChanged handlers write the user's edits into it.
    ''' HasProjectChanged compares it with the item's header, and NextValidation uses its path
    ''' or copies it into the shared project.
    ''' </summary>
    Private _projectHeader As Projects.ProjectHeader

    ''' <summary>
    ''' Shown by both confirmation prompts. Answering No cancels the pending mode switch or
    ''' selection change.
    ''' </summary>
    Private Const TXT_CHANGES As String = "The Selected Project has Changed,If You continue the changes will be lost. Do You Want to Continue?"

    ''' <summary>
    ''' The working header and the two lists exist before InitializeComponent, whose checking of
    ''' rbNewProject already runs the TextChanged handlers; the lists are read in the Load handler
    ''' from beside the executable, as the explorer reads them.
    ''' </summary>
    Public Sub New()
        MyBase.New(1, 0, 2, "Building Project Wizard", "Project Details", "Start a new project, or choose an existing or imported project, and enter its details")

        _projectHeader = New Projects.ProjectHeader
        _projects = New Projects.Projects
        _portalTransfers = New PortalTransfers
        _portalTransfersPath = Application.StartupPath + "\PortalTransfers.xml"
        _transferSchemaPath = Application.StartupPath + "\PortalTransfer.xsd"

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Moves focus out of the page to the buttons of the hosting container, so Tab from the
    ''' last box and Shift+Tab from the mode buttons leave the page instead of cycling inside
    ''' it. Returning True marks the key as handled, and any other key goes to the base processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        Select Case keyData

            ' keyData carries the modifier keys, so Shift+Tab arrives as Tab Or Shift and
            ' never matches this plain Tab case.
            Case Keys.Tab

                If txtNotes.Focused Then

                    ' The grandparent must be a WizardContainer or a PageContainer, because
                    ' any other type fails the cast in the Else branch. In a wizard Tab goes
                    ' to Next, and in a page container it goes to OK.
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnNext.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnOK.Focus()
                    End If

                    Return True

                End If

            ' Shift+Tab from any of the three mode radio buttons goes to the container's Back
            ' button in a wizard, or to Cancel in a page container.
            Case Keys.Tab Or Keys.Shift

                If rbNewProject.Focused _
                OrElse rbImport.Focused _
                OrElse rbExistingProject.Focused Then

                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnCancel.Focus()
                    End If

                    Return True

                End If

        End Select

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Private Sub BuildingProjectWizardPage1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The project list always lives in Projects.xml under the application's startup
        ' folder, and OpenProjectDialog saves to this same path.
        _projectsPath = Application.StartupPath + "\Projects.xml"
        _projects.Load(_projectsPath)

        _portalTransfers.Load(_portalTransfersPath, _transferSchemaPath)

    End Sub

    Public Overrides Function BackValidation() As Boolean

        ' Always returns False, so this page never approves a move back.
        Return False

    End Function

    ''' <summary>
    ''' Decides whether the wizard may move on and prepares Project.SharedInstance for the
    ''' chosen mode: new project, existing file or import. It returns False, keeping the user on
    ''' the page, when nothing is selected, the file is missing, or the import copy returns a
    ''' message.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean

        Dim AllowedToLeave As Boolean = False

        If rbNewProject.Checked Then

            ' No project is created here. The edited header fields are copied into the
            ' existing shared instance, which rbNewProject_CheckedChanged replaces with a
            ' fresh one whenever this mode is chosen.
            _projectHeader.CopyToProject(Projects.Project.SharedInstance)

            AllowedToLeave = True

        ElseIf rbExistingProject.Checked Then

            ' With nothing selected, AllowedToLeave stays False and the page stays open
            ' without a message.
            If lvFiles.SelectedItems.Count > 0 Then


                ' The handlers are attached to the Project type's events, and SharedInstance
                ' is then replaced at once by the loaded project. The instance created here is
                ' never used for data.
                Project.SharedInstance = New Project

                'Set up project by hooking into status update,is design dirty event and setting defaults
                RemoveHandler Project.StatusUpdate, New Project.StatusUpdateEventHandler(AddressOf Project_StatusUpdate)
                RemoveHandler Project.IsDesignDirtyChanged, New Project.IsDesignDirtyChangedEventHandler(AddressOf Project_IsDesignDirtyChanged)
                AddHandler Project.StatusUpdate, New Project.StatusUpdateEventHandler(AddressOf Project_StatusUpdate)
                AddHandler Project.IsDesignDirtyChanged, New Project.IsDesignDirtyChangedEventHandler(AddressOf Project_IsDesignDirtyChanged)

                ' _projectHeader.ProjectPath is the path of the selected item, copied in by
                ' DisplayProjectInformation. A Nothing result is treated as a missing file.
                Project.SharedInstance = Project.Load(_projectHeader.ProjectPath)

                'If the project file no longer exists,warn the user and stay on the page
                If Project.SharedInstance Is Nothing Then
                    MessageBox.Show("Cannot proceed - the selected project file is missing")
                Else
                    AllowedToLeave = True
                End If

            End If

        ElseIf rbImport.Checked AndAlso lvFiles.SelectedItems.Count > 0 Then

            'In order to continue the file selected must exist
            If PortalTransfer.SharedInstance.Import(_projectHeader.ProjectPath, _transferSchemaPath) Then

                'Set up project by hooking into status update,is design dirty event and setting defaults
                Project.SharedInstance = New Project
                ' Unlike the existing-file path, the import path keeps this new instance. It
                ' sets default load factors and combinations first, then copies the transfer
                ' data in over those defaults.
                RemoveHandler Project.StatusUpdate, New Project.StatusUpdateEventHandler(AddressOf Project_StatusUpdate)
                RemoveHandler Project.IsDesignDirtyChanged, New Project.IsDesignDirtyChangedEventHandler(AddressOf Project_IsDesignDirtyChanged)
                AddHandler Project.StatusUpdate, New Project.StatusUpdateEventHandler(AddressOf Project_StatusUpdate)
                AddHandler Project.IsDesignDirtyChanged, New Project.IsDesignDirtyChangedEventHandler(AddressOf Project_IsDesignDirtyChanged)
                Project.SharedInstance.LoadFactors.SetDefaults()
                Project.SharedInstance.LoadCombinations.SetDefaults()

                ' An empty string means the copy succeeded. Any other text is a message for
                ' the user.
                Dim CopyMessage As String = PortalTransfer.SharedInstance.CopyToProject(Project.SharedInstance)

                'Copy the data to the project
                If CopyMessage.Length <> 0 Then

                    ' The "Import Cancelled" text is not shown, but the page still stays open
                    ' because AllowedToLeave remains False.
                    If CopyMessage <> "Import Cancelled" Then
                        MessageBox.Show(CopyMessage)
                    End If

                Else
                    AllowedToLeave = True
                End If

            Else
                ' Import returned False for the selected transfer file, and the user is told
                ' the file is missing.
                MessageBox.Show("Cannot proceed - the selected import file is missing")
            End If

        End If

        Return AllowedToLeave

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clears the text when the new project radio button is checked and disables the
    '''  textboxes
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub DisableAndClearText()
        ' Clearing the editable boxes fires their TextChanged handlers, which also blank the
        ' matching fields of _projectHeader. The path and date boxes have no such handlers, so
        ' ProjectPath and the dates in _projectHeader keep their values.
        txtFileLocation.Text = ""

        txtJobNumber.Text = ""
        txtJobNumber.Enabled = False

        txtProjectTitle.Enabled = False
        txtProjectTitle.Text = ""

        txtClient.Text = ""
        txtClient.Enabled = False

        txtStructure.Enabled = False
        txtStructure.Text = ""

        txtEngineer.Text = ""
        txtEngineer.Enabled = False

        txtNotes.Enabled = False
        txtNotes.Text = ""
        txtCreated.Text = ""
        txtModified.Text = ""
    End Sub
#Region "Project Listview"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clears the project information group box,adds the general defaults to the list
    ''' view and fills it in with all the project headers from the linkfile 
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ShowImports()


        ' SetupGrid empties the list first, so the placeholder always lands at index 0 and
        ' real entries start at index 1. Every handler treats index 0 as the "More Imports..."
        ' command, not as a file.
        SetupGrid()

        lvFiles.Items.Add("More Imports...")

        For Each header As ProjectHeader In _portalTransfers
            ' Only the file name is shown in the row. The full path stays in the header stored
            ' in Tag.
            Dim item As ListViewItem = lvFiles.Items.Add(System.IO.Path.GetFileName(header.ProjectPath))

            With item.SubItems
                .Add(header.JobNumber)
                .Add(header.Title)
                .Add(header.Structure)
                .Add(header.Engineer)
                ' A date cell shows its value only when it is not the default DateTime of
                ' year 1. An unset date adds an empty cell.
                .Add(If(header.Created <> DateTime.MinValue, header.Created.ToString("dd/MM/yyyy HH:mm:ss"), ""))
                .Add(If(header.LastModified <> DateTime.MinValue, header.LastModified.ToString("dd/MM/yyyy HH:mm:ss"), ""))
            End With

            ' Tag keeps the header so that DisplayProjectInformation and HasProjectChanged can
            ' read it back from the item by its index.
            item.Tag = header

        Next
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clears the project information group box,adds the general defaults to the list
    ''' view and fills it in with all the project headers from the linkfile 
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ShowProjects()
        ' Same layout as ShowImports, with "More Projects..." at index 0 and one row per entry
        ' of _projects, in collection order.
        SetupGrid()
        lvFiles.Items.Add("More Projects...")


        For Each header As ProjectHeader In _projects
            Dim item As ListViewItem = lvFiles.Items.Add(System.IO.Path.GetFileName(header.ProjectPath))

            With item.SubItems
                .Add(header.JobNumber)
                .Add(header.Title)
                .Add(header.Structure)
                .Add(header.Engineer)
                .Add(If(header.Created <> DateTime.MinValue, header.Created.ToString("dd/MM/yyyy HH:mm:ss"), ""))
                .Add(If(header.LastModified <> DateTime.MinValue, header.LastModified.ToString("dd/MM/yyyy HH:mm:ss"), ""))
            End With

            item.Tag = header
        Next
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clear the list view and sets up the headings.Enables the listview if it is disabled.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetupGrid()

        ' Columns are cleared as well as items, so repeated calls do not add the seven
        ' headings twice. The column order matches the sub-items added by ShowProjects and
        ' ShowImports.
        lvFiles.Columns.Clear()
        lvFiles.Items.Clear()
        With lvFiles
            ' rbNewProject_CheckedChanged disables the list after calling this method.
            ' Switching back to a list mode re-enables it through this call.
            .Enabled = True
            With .Columns

                .Add("File Name", 100, HorizontalAlignment.Left)
                .Add("Job Number", 100, HorizontalAlignment.Left)
                .Add("Title", 100, HorizontalAlignment.Left)
                .Add("Structure", 100, HorizontalAlignment.Left)
                .Add("Engineer", 100, HorizontalAlignment.Left)
                .Add("Created", 116, HorizontalAlignment.Left)
                .Add("Modified", 116, HorizontalAlignment.Left)

            End With
        End With
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Opens the projects dialog and sets up a new project header and adds it to the 
    ''' projects collection.It then re-displays the list view with the new project
    '''  header in it
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub OpenProjectDialog()
        Dim dialog As OpenFileDialog = New OpenFileDialog

        With dialog
            .InitialDirectory = Application.StartupPath
            .Title = "Open Project"
            .Filter = "Toolkit Project (*.tkp)|*.tkp|All Files|*.*"
            ' Cancelling the dialog leaves both the list and the collection untouched.
            If .ShowDialog() = DialogResult.OK Then

                ' The new list entry's header is built from the loaded project's own fields,
                ' so the row reflects the file's contents.
                Dim proj As Project = Project.Load(.FileName)
                If proj Is Nothing Then
                    MessageBox.Show("Cannot proceed - the selected project file is missing")
                    Exit Sub
                End If

                'Set up the header for the project selected
                Dim ph As ProjectHeader = New ProjectHeader
                With ph
                    .ProjectPath = dialog.FileName
                    .JobNumber = proj.JobNumber
                    .Title = proj.Title
                    .Structure = proj.Structure
                    .Engineer = proj.Engineer
                    .Client = proj.Client
                    .Notes = proj.Notes
                    .Created = proj.Created
                    .LastModified = proj.LastModified
                End With

                'Add the directory file and save the collection
                _projects.Add(ph)
                ' The collection is saved straight away, so the new entry is in Projects.xml
                ' even if the wizard is later cancelled.
                _projects.Save(_projectsPath)

                'Re-display the list view
                ShowProjects()

                ' Selects index 1, the first real entry after the placeholder. This raises
                ' SelectedIndexChanged, which fills the information boxes from that entry.
                lvFiles.Items(1).Selected = True
            End If
        End With

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Opens the import dialog and sets up a new project header and adds it to the 
    ''' projects collection.It then re-displays the list view with the new project
    '''  header in it
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub OpenImportDialog()

        ' Same flow as OpenProjectDialog, but for transfer files. The header fields come from
        ' the imported data through CopyToProjectHeader.
        Dim Dialog As OpenFileDialog = New OpenFileDialog

        With Dialog
            .InitialDirectory = Application.StartupPath
            .Title = "Import Project"
            .Filter = "XML Document (*.xml)|*.xml|All Files|*.*"
            If .ShowDialog() = DialogResult.OK Then

                'Select the imported file and check if it exists.If not warn the user
                If PortalTransfer.SharedInstance.Import(.FileName, _transferSchemaPath) Then
                    Dim ph As ProjectHeader = New ProjectHeader

                    'Copy the fields to the project
                    PortalTransfer.SharedInstance.CopyToProjectHeader(ph)

                    'Add the directory file and save the collection
                    _portalTransfers.Add(ph)
                    ' Saved at once, like the project list, so the entry is kept whatever
                    ' happens later in the wizard.
                    _portalTransfers.Save(_portalTransfersPath)

                    ShowImports()

                    ' As in OpenProjectDialog, selecting index 1 fills the boxes from the
                    ' first real entry.
                    lvFiles.Items(1).Selected = True
                Else
                    MessageBox.Show("Cannot proceed - the selected import file is missing")
                End If
            End If
        End With

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Display the project information of the selected project in the information columns
    ''' </summary>
    ''' <param name="index">index selected</param>
    ''' -----------------------------------------------------------------------------
    Private Sub DisplayProjectInformation(ByVal index As Integer)

        'Copy the selected project header to the current header
        Dim header As ProjectHeader = CType(lvFiles.Items.Item(index).Tag, ProjectHeader)
        ' The selected header is copied into _projectHeader, not referenced. Edits in the
        ' boxes change only the working copy, so HasProjectChanged can compare the two.
        header.CopyToProjectHeader(_projectHeader)

        ' Setting the box texts fires the TextChanged handlers, which write the same values
        ' back into _projectHeader and leave it matching the item's header.
        With _projectHeader
            txtFileLocation.Text = .ProjectPath

            txtJobNumber.Text = .JobNumber
            txtProjectTitle.Text = .Title
            txtStructure.Text = .Structure
            txtEngineer.Text = .Engineer
            txtClient.Text = .Client
            txtNotes.Text = .Notes
            ' Uses the same default-date test as the list rows, so an unset date is not
            ' written to the box.
            If .Created <> DateTime.MinValue Then
                txtCreated.Text = .Created.ToString("dd/MM/yyyy HH:mm:ss")
            End If
            If .LastModified <> DateTime.MinValue Then
                txtModified.Text = .LastModified.ToString("dd/MM/yyyy HH:mm:ss")
            End If

        End With
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if the header currently selected has changed from that in the list view
    ''' </summary>
    ''' <param name="selectedIndex">Index of the project header selected</param>
    ''' <returns>True if the header has changed,otherwise false</returns>
    ''' -----------------------------------------------------------------------------
    Private Function HasProjectChanged(ByVal selectedIndex As Integer) As Boolean

        Dim ph As ProjectHeader = CType(lvFiles.Items.Item(selectedIndex).Tag, ProjectHeader)

        ' Only a CompareTo result of -1 counts as a change. Zero or any other value is treated
        ' as unchanged.
        If _projectHeader.CompareTo(ph) = -1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Displays the files associated with projects and clears the existing text in the
    ''' boxes
    ''' </summary>
    ''' <param name="sender">Object which sent the message</param>
    ''' <param name="e">Event arguements associated with the action</param>
    ''' -----------------------------------------------------------------------------
    Private Sub rbExistingProject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExistingProject.CheckedChanged

        ' Rebuilds the list from _projects and then clears and disables the boxes. Selecting
        ' index 1 afterwards refills and re-enables them through lvFiles_SelectedIndexChanged.
        If rbExistingProject.Checked Then

            'List the projects
            ShowProjects()
            DisableAndClearText()


            ' When the list holds only the placeholder, nothing is selected and the boxes stay
            ' disabled and empty.
            If lvFiles.Items.Count > 1 Then
                lvFiles.Items(1).Selected = True
            End If


        End If


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handles the CheckedChanged event of the rbImport control.When
    ''' the import radio is selected the import files are listed in the listview
    ''' </summary>
    ''' <param name="sender">Object raising the event</param>
    ''' <param name="e">Arguements associated with the event</param>
    ''' -----------------------------------------------------------------------------
    Private Sub rbImport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImport.CheckedChanged

        ' Same sequence as rbExistingProject_CheckedChanged, using the list of transfer files.
        If rbImport.Checked Then

            'Show import documents and select first item
            ShowImports()
            DisableAndClearText()

            If lvFiles.Items.Count > 1 Then
                lvFiles.Items(1).Selected = True
            End If
        End If

    End Sub

    Private Sub rbNewProject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNewProject.CheckedChanged

        ' Each time this mode is chosen, a fresh shared project with default load factors and
        ' combinations replaces the previous one. All header boxes are then enabled and
        ' emptied for typing.
        If rbNewProject.Checked Then

            Project.SharedInstance = New Project

            ' The subscriptions are on the Project type's events, so the project's status and
            ' dirty changes reach this page's listeners through the relay methods.
            RemoveHandler Project.StatusUpdate, New Project.StatusUpdateEventHandler(AddressOf Project_StatusUpdate)
            RemoveHandler Project.IsDesignDirtyChanged, New Project.IsDesignDirtyChangedEventHandler(AddressOf Project_IsDesignDirtyChanged)
            AddHandler Project.StatusUpdate, New Project.StatusUpdateEventHandler(AddressOf Project_StatusUpdate)
            AddHandler Project.IsDesignDirtyChanged, New Project.IsDesignDirtyChangedEventHandler(AddressOf Project_IsDesignDirtyChanged)

            Project.SharedInstance.LoadFactors.SetDefaults()
            Project.SharedInstance.LoadCombinations.SetDefaults()

            ' Emptying the boxes also empties the matching _projectHeader fields through the
            ' TextChanged handlers. NextValidation later copies those fields into the new
            ' project.
            txtFileLocation.Text = ""

            txtJobNumber.Text = ""
            txtJobNumber.Enabled = True

            txtProjectTitle.Enabled = True
            txtProjectTitle.Text = ""

            txtClient.Text = ""
            txtClient.Enabled = True

            txtStructure.Enabled = True
            txtStructure.Text = ""

            txtEngineer.Text = ""
            txtEngineer.Enabled = True

            txtNotes.Enabled = True
            txtNotes.Text = ""

            txtCreated.Text = ""
            txtModified.Text = ""

            SetupGrid()
            ' SetupGrid leaves the list enabled, so it is disabled afterwards. In this mode
            ' the list shows only empty headings.
            lvFiles.Enabled = False

        Else

            ' Leaving this mode clears and disables the boxes. The newly checked button's own
            ' handler rebuilds the list.
            DisableAndClearText()

        End If


    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons and runs before the checked state changes. e
    ''' is passed ByRef, so setting Cancel reaches the caller and stops the switch.
    ''' </summary>
    Private Sub rbExistingProject_BeforeCheckChanged(ByVal sender As System.Object, ByRef e As Evriria.Windows.Forms.CheckChangedEventArgs) Handles rbExistingProject.BeforeCheckChanged, rbImport.BeforeCheckChanged, rbNewProject.BeforeCheckChanged

        ' Only the list modes can hold edits to a listed header. New-project mode has no list
        ' item to compare against.
        If rbExistingProject.Checked OrElse rbImport.Checked Then

            'Now check if the project has changed
            If lvFiles.SelectedItems.Count > 0 Then
                ' Index 0 is the placeholder and holds no header in Tag, so it is never
                ' compared.
                If lvFiles.SelectedItems(0).Index > 0 AndAlso HasProjectChanged(lvFiles.SelectedItems(0).Index) Then
                    If MsgBox(TXT_CHANGES, MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.No Then
                        e.Cancel = True
                    End If

                End If

            End If

        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Display the project information of the selected project
    ''' </summary>
    ''' <param name="sender">Object generating click event</param>
    ''' <param name="e">EventArgs for ths project listview item selection</param>
    ''' -----------------------------------------------------------------------------
    Private Sub lvFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.SelectedIndexChanged

        ' The ListView raises this event both when an item is deselected and when one is
        ' selected. A change of selection therefore passes through a moment with no selected
        ' item.
        If lvFiles.SelectedItems.Count > 0 Then

            ' The placeholder at index 0 is never shown as project data.
            If lvFiles.SelectedItems(0).Index > 0 Then 'Display project info in information columns

                If rbExistingProject.Checked OrElse rbImport.Checked Then

                    DisplayProjectInformation(lvFiles.SelectedItems(0).Index)

                    ' The boxes are enabled only once real header data is shown.
                    ' DisableAndClearText turns them off again.
                    txtJobNumber.Enabled = True
                    txtProjectTitle.Enabled = True
                    txtClient.Enabled = True
                    txtStructure.Enabled = True
                    txtEngineer.Enabled = True
                    txtNotes.Enabled = True
                End If
            End If
        End If

        ' During the empty moment between deselect and select, or when nothing is chosen in a
        ' list mode, the boxes are cleared and disabled.
        If lvFiles.SelectedItems.Count = 0 AndAlso (rbExistingProject.Checked OrElse rbImport.Checked) Then
            DisableAndClearText()
        End If

    End Sub

    ''' <summary>
    ''' Runs before the list selection moves: SelectedIndex is the item being left and NextIndex
    ''' the one requested. For example, leaving an edited item 2 for item 3 asks first, and No
    ''' keeps item 2 and its edits. Choosing index 0 never selects the placeholder; the change
    ''' is cancelled and the matching open dialog runs.
    ''' </summary>
    Private Sub lvFiles_BeforeSelectedIndexChange(ByVal sender As System.Object, ByRef e As Evriria.Windows.Forms.SelectedIndexChangingEventArgs) Handles lvFiles.BeforeSelectedIndexChange
        If e.SelectedIndex > 0 Then

            If rbExistingProject.Checked OrElse rbImport.Checked Then

                ' Answering Yes lets the change go ahead. DisplayProjectInformation then
                ' overwrites the working header, which discards the edits.
                If HasProjectChanged(e.SelectedIndex) Then
                    If MsgBox(TXT_CHANGES, MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

            End If

        End If

        ' Cancel is set before the dialog opens. If a file is picked, the dialog itself
        ' rebuilds the list and selects index 1.
        If e.NextIndex = 0 AndAlso rbExistingProject.Checked Then

            e.Cancel = True
            OpenProjectDialog()
        End If

        If e.NextIndex = 0 AndAlso rbImport.Checked Then

            e.Cancel = True
            OpenImportDialog()
        End If

    End Sub

    ''' <summary>
    ''' Each TextChanged handler keeps one field of _projectHeader in step with its box. Typing
    ''' therefore makes HasProjectChanged see a difference, and the edits reach NextValidation.
    ''' </summary>
    Private Sub txtJobNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJobNumber.TextChanged
        _projectHeader.JobNumber = txtJobNumber.Text
    End Sub
    Private Sub txtProjectTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectTitle.TextChanged
        _projectHeader.Title = txtProjectTitle.Text
    End Sub
    Private Sub txtStructure_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStructure.TextChanged
        _projectHeader.Structure = txtStructure.Text
    End Sub
    Private Sub txtEngineer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEngineer.TextChanged
        _projectHeader.Engineer = txtEngineer.Text
    End Sub
    Private Sub txtClient_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClient.TextChanged
        _projectHeader.Client = txtClient.Text
    End Sub
    Private Sub txtNotes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNotes.TextChanged
        _projectHeader.Notes = txtNotes.Text
    End Sub

    ''' <summary>
    ''' Attached to the Project type's StatusUpdate event by the mode handlers, and forwards it
    ''' to this page's own event.
    ''' </summary>
    Private Sub Project_StatusUpdate(ByVal sender As Object, ByVal e As Projects.Project.StatusUpdateEventArgs)
        OnStatusUpdate(sender, e)
    End Sub

    ''' <summary>
    ''' Attached together with Project_StatusUpdate whenever a shared project is set up.
    ''' </summary>
    Private Sub Project_IsDesignDirtyChanged(ByVal sender As Object, ByVal e As Projects.Project.IsDesignDirtyChangedEventArgs)

        'Relay the change to listening objects
        OnIsDesignDirtyChanged(sender, e)
    End Sub

#End Region

End Class

#End Region
