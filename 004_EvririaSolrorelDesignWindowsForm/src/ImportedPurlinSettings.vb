Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Projects.BayPurlin

''' <summary>
''' The caller opens the form through the ShowDialog overload below and reads the read-only
''' properties afterwards. The backing fields are written only when OK is clicked, so after Cancel
''' the properties keep their earlier values.
''' </summary>
Public Class ImportedPurlinSettings
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	''' <summary>
	''' The combo lists are filled after InitializeComponent because ShowDialog later selects
	''' entries by setting Text, which needs the items to exist.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		FormInitialization()
	End Sub
#End Region

#Region " Fields "

	Private _importedPurlinsSystemType As SystemTypes
	Private _overrideImportedPurlinLayout As Boolean
	''' <summary>
	''' Holds the converted choice from cboPurlinDistanceFrom; it is set only in btnOK_Click.
	''' </summary>
	Private _importedPurlinsPositionFrom As DistanceFromTypes
	Private _importedPurlinsDeflectionLimit_Downward As Integer
	Private _importedPurlinsDeflectionLimit_Upward As Integer
	Private _overrideImportedPurlinSections As Boolean
	Private _restrictSectionSelection As Boolean
	''' <summary>
	''' Parsed from cboSectionDepth's text on OK, so it is a depth in millimetres as listed in that
	''' combo.
	''' </summary>
	Private _restrictToSectionDepth As Integer
    ''' <summary>
    ''' When True, cboSystemType_SelectedIndexChanged skips its enable logic, so
    ''' chkOverrideImportedLayout keeps whatever Enabled state it already has (disabled by the
    ''' designer).
    ''' </summary>
    Private _restraintOnly As Boolean
	''' <summary>
	''' Records whether the incoming system type is a single-span kind. It decides which later
	''' system type choices allow overriding the layout.
	''' </summary>
	Private _defaultSingleSpanLayout As Boolean

#End Region

#Region " Properties "

	Public ReadOnly Property ImportedPurlinsSystemType() As SystemTypes
		Get
			Return _importedPurlinsSystemType
		End Get
	End Property
	Public ReadOnly Property OverrideImportedPurlinLayout() As Boolean
		Get
			Return _overrideImportedPurlinLayout
		End Get
	End Property
	Public ReadOnly Property ImportedPurlinsPositionFrom() As DistanceFromTypes
		Get
			Return _importedPurlinsPositionFrom
		End Get
	End Property
	Public ReadOnly Property ImportedPurlinsDeflectionLimit_Downward() As Integer
		Get
			Return _importedPurlinsDeflectionLimit_Downward
		End Get
	End Property
	Public ReadOnly Property ImportedPurlinsDeflectionLimit_Upward() As Integer
		Get
			Return _importedPurlinsDeflectionLimit_Upward
		End Get
	End Property
	Public ReadOnly Property OverrideImportedPurlinSections() As Boolean
		Get
			Return _overrideImportedPurlinSections
		End Get
	End Property
	Public ReadOnly Property RestrictSectionSelection() As Boolean
		Get
			Return _restrictSectionSelection
		End Get
	End Property
	Public ReadOnly Property RestrictToSectionDepth() As Integer
		Get
			Return _restrictToSectionDepth
		End Get
	End Property
    ''' <summary>
    ''' Returns the flag that was passed to ShowDialog; no control on the form changes it.
    ''' </summary>
    Public ReadOnly Property restraintOnly() As Boolean
        Get
            Return _restraintOnly
        End Get
    End Property
#End Region

#Region " Overloads "

    ''' <summary>
    ''' The dialog state is set up first, then the controls are filled, then the form is shown
    ''' modally. Each assignment to a control's Text or Checked below can raise the change handlers,
    ''' so the fields they read must already be set.
    ''' </summary>
    Public Overloads Function ShowDialog(owner As IWin32Window, _
                                         importedPurlinsSystemType As SystemTypes, _
                                         overrideImportedPurlinLayout As Boolean, _
                                         importedPurlinsPositionFrom As DistanceFromTypes, _
                                         importedPurlinsDeflectionLimit_Downward As Integer, _
                                         importedPurlinsDeflectionLimit_Upward As Integer, _
                                         overrideImportedPurlinSections As Boolean, _
                                         restrictSectionSelection As Boolean, _
                                         restrictToSectionDepth As Integer, _
                                         includeP3xxSections As Boolean, _
                                         restraintOnly As Boolean) As System.Windows.Forms.DialogResult

        _restraintOnly = restraintOnly
        ' A system type that matches none of these cases leaves _defaultSingleSpanLayout
        ' unchanged, which is False on a new form.
        Select Case importedPurlinsSystemType
            Case SystemTypes.DoubleSpanSleeved, _
                 SystemTypes.HeavyEndBayDoubleSpanLengths
                _defaultSingleSpanLayout = False
            Case SystemTypes.SingleSpanSleeved, _
                 SystemTypes.HeavyEndBaySingleSpanLengths, _
                 SystemTypes.SingleSpanLengths
                _defaultSingleSpanLayout = True
        End Select

		Dim sysTypeConverter As SystemTypeConverter

		sysTypeConverter = New SystemTypeConverter()
		' On a drop-down list, setting Text selects the matching item and raises
		' SelectedIndexChanged. That runs the layout-override enable logic using the two fields
		' set above.
		Me.cboSystemType.Text = sysTypeConverter.ConvertToString(importedPurlinsSystemType)
		' Checking this box raises its CheckStateChanged handler, which forces and locks the
		' sections checkbox. The next two assignments then run the section handlers in turn.
		Me.chkOverrideImportedLayout.Checked = overrideImportedPurlinLayout
		Dim distFromConverter As DistanceFromConverter

		distFromConverter = New DistanceFromConverter()
		Me.cboPurlinDistanceFrom.Text = distFromConverter.ConvertToString(importedPurlinsPositionFrom)
		Me.txtDeflectionLimit_Downward.Text = importedPurlinsDeflectionLimit_Downward.ToString()
		Me.txtDeflectionLimit_Upward.Text = importedPurlinsDeflectionLimit_Upward.ToString()
		Me.chkOverrideImportedSections.Checked = overrideImportedPurlinSections
		Me.chkRestrictSectionSelection.Checked = restrictSectionSelection

		Dim sect As Sections.MultibeamSection
		Dim sectDepth As Integer
		Dim sectionDepths As String

		' Adds each distinct depth once, in the order of the weight-sorted list. For example,
		' depths 200, 250, 200 and 350 with includeP3xxSections False give the items "200" and
		' "250".
		For Each sect In Sections.Sections.SharedInstance.MultibeamSectionsSortedByWeight
			With sect
                sectDepth = .SectionDepth_mm
                If includeP3xxSections OrElse sectDepth < 300 Then
                    sectionDepths = sectDepth.ToString
                    If Not Me.cboSectionDepth.Items.Contains(sectionDepths) Then Me.cboSectionDepth.Items.Add(sectionDepths)
                End If
			End With
		Next

		' This selects the matching depth item if there is one. btnOK_Click later converts this
		' text with CInt, so it must hold an integer when OK is pressed.
		Me.cboSectionDepth.Text = restrictToSectionDepth.ToString

		Return MyBase.ShowDialog(owner)
	End Function
#End Region

#Region " Methods "

	''' <summary>
	''' These strings must match the literals tested in cboSystemType_SelectedIndexChanged and the
	''' text the converters read and write.
	''' </summary>
	Private Sub FormInitialization()
		With Me.cboSystemType.Items
			.Add("Double Span Sleeved")
			.Add("Single Span Sleeved")
			.Add("Heavy End Bay Double Span Lengths")
			.Add("Heavy End Bay Single Span Lengths")
			.Add("Single Span Lengths")
		End With

		With Me.cboPurlinDistanceFrom.Items
			.Add("Apex to Eaves")
			.Add("Eaves to Apex")
		End With
	End Sub
#End Region

#Region " Handlers "

	''' <summary>
	''' This is the only place the control values are copied into the fields. btnOK has no
	''' DialogResult in the designer, so setting it here is what closes the modal form with OK.
	''' </summary>
	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Dim deflectionDownward As Integer
		Dim deflectionUpward As Integer
		If Not Integer.TryParse(Me.txtDeflectionLimit_Downward.Text, deflectionDownward) OrElse _
		   Not Integer.TryParse(Me.txtDeflectionLimit_Upward.Text, deflectionUpward) Then
			Return
		End If
		Dim sysTypeConverter As SystemTypeConverter

		sysTypeConverter = New SystemTypeConverter()
		_importedPurlinsSystemType = CType(sysTypeConverter.ConvertFrom(Me.cboSystemType.Text), SystemTypes)
		_overrideImportedPurlinLayout = Me.chkOverrideImportedLayout.Checked
		Dim distFromConverter As DistanceFromConverter

		distFromConverter = New DistanceFromConverter()
		_importedPurlinsPositionFrom = CType(distFromConverter.ConvertFrom(Me.cboPurlinDistanceFrom.Text), DistanceFromTypes)
		' Empty or non-numeric text keeps the dialog open. The box limits input to seven digits with no sign.
		_importedPurlinsDeflectionLimit_Downward = deflectionDownward
		_importedPurlinsDeflectionLimit_Upward = deflectionUpward
		_overrideImportedPurlinSections = Me.chkOverrideImportedSections.Checked
		_restrictSectionSelection = Me.chkRestrictSectionSelection.Checked
		_restrictToSectionDepth = CInt(Me.cboSectionDepth.Text)

		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub

    ''' <summary>
    ''' The layout override is offered only when the chosen span kind differs from the incoming one.
    ''' For example, an incoming SingleSpanSleeved gives _defaultSingleSpanLayout True. Choosing
    ''' "Double Span Sleeved" then enables the box, while "Single Span Lengths" unchecks and
    ''' disables it.
    ''' </summary>
    Private Sub cboSystemType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSystemType.SelectedIndexChanged
        If Not _restraintOnly Then
            Select Case cboSystemType.Text
                Case "Double Span Sleeved", _
                     "Heavy End Bay Double Span Lengths"
                    If _defaultSingleSpanLayout Then
                        Me.chkOverrideImportedLayout.Enabled = True
                    Else
                        ' Unchecking before disabling raises
                        ' chkOverrideImportedLayout_CheckStateChanged, which unlocks the sections
                        ' checkbox again.
                        Me.chkOverrideImportedLayout.Checked = False
                        Me.chkOverrideImportedLayout.Enabled = False
                    End If
                Case "Single Span Sleeved", _
                     "Heavy End Bay Single Span Lengths", _
                     "Single Span Lengths"
                    If Not _defaultSingleSpanLayout Then
                        Me.chkOverrideImportedLayout.Enabled = True
                    Else
                        Me.chkOverrideImportedLayout.Checked = False
                        Me.chkOverrideImportedLayout.Enabled = False
                    End If
            End Select
        End If
    End Sub

	''' <summary>
	''' While the layout is overridden, sections are forced to be overridden and the user cannot
	''' clear that box.
	''' </summary>
	Private Sub chkOverrideImportedLayout_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverrideImportedLayout.CheckStateChanged
		If chkOverrideImportedLayout.Checked Then
			Me.chkOverrideImportedSections.Enabled = False
			Me.chkOverrideImportedSections.Checked = True
		Else
			Me.chkOverrideImportedSections.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Enabling a checkbox raises no event, so the restrict handler is called directly to bring the
	''' depth controls into line with its current state.
	''' </summary>
	Private Sub chkOverrideImportedSections_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverrideImportedSections.CheckStateChanged
		If Me.chkOverrideImportedSections.Checked Then
			Me.chkRestrictSectionSelection.Enabled = True
			chkRestrictSectionSelection_CheckStateChanged(Me, EventArgs.Empty)
		Else
			Me.chkRestrictSectionSelection.Enabled = False
			' Setting this to True raises chkRestrictSectionSelection_CheckStateChanged. That
			' handler does nothing here because sections are unchecked, so the depth controls are
			' disabled explicitly.
			Me.chkRestrictSectionSelection.Checked = True
			Me.lblSectionDepth.Enabled = False
			Me.cboSectionDepth.Enabled = False
		End If
	End Sub

	Private Sub chkRestrictSectionSelection_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRestrictSectionSelection.CheckStateChanged
		' When sections are not overridden, this leaves the depth controls in the disabled state
		' set by the sections handler.
		If Me.chkOverrideImportedSections.Checked Then
			If Me.chkRestrictSectionSelection.Checked Then
				Me.lblSectionDepth.Enabled = True
				Me.cboSectionDepth.Enabled = True
			Else
				Me.lblSectionDepth.Enabled = False
				Me.cboSectionDepth.Enabled = False
			End If
		End If
	End Sub
#End Region

End Class
