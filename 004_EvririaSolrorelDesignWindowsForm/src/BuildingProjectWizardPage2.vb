Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections

Partial Public Class BuildingProjectWizardPage2
    Inherits WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is True the call came from Dispose(), so the managed components in the
        ' container may be released; when False, managed objects must not be touched. components
        ' stays Nothing when the designer added no components that need disposal, so the null
        ' check avoids an exception.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call comes last, after the container is released, so the form's own handle and
        ' base-class resources are always freed; leaving it out would leak them.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class wire up to these controls;
    ''' assigning a new instance to a field moves the handlers to it. Friend scope lets other code
    ''' in the same assembly reach each control.
    ''' </summary>
    Friend WithEvents lblRooftype As System.Windows.Forms.Label
    ''' <summary>
    ''' The numeric text boxes come from the Evriria.Windows.Forms library, not from Windows Forms
    ''' itself, so their parsing and range rules live there.
    ''' </summary>
    Friend WithEvents txtCladdingThickness As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtSheetingDimension As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtParapetHeight As Evriria.Windows.Forms.NumericTextBox
    ''' <summary>
    ''' Face lengths are paired by opposite faces, one field for faces 1 and 3 and one for faces 2
    ''' and 4. Cladding, sheeting and eaves beam offsets further down have one field for each face
    ''' from 1 to 4.
    ''' </summary>
    Friend WithEvents txtFace13Length As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtEavesRadius As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtApexHeight As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace24Length As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtMansardSlope As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents DesignView1 As Evriria.Solrorel.Design.Controls.DesignView
    Friend WithEvents lblParapetHeight As System.Windows.Forms.Label
    Friend WithEvents lblEavesRadius As System.Windows.Forms.Label
    Friend WithEvents lblMansardSlope As System.Windows.Forms.Label
    ''' <summary>
    ''' Member sections are chosen from combo boxes rather than typed, one for roof rafters and,
    ''' further down, one each for outer and inner wall columns.
    ''' </summary>
    Friend WithEvents cmbRoofRafterSection As System.Windows.Forms.ComboBox
    Friend WithEvents lblRoofRaterSection As System.Windows.Forms.Label
    Friend WithEvents txtDiagonalDimension As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblDiagonalDimension As System.Windows.Forms.Label
    Friend WithEvents cmbRoofType As System.Windows.Forms.ComboBox
    Friend WithEvents grpRoof As System.Windows.Forms.GroupBox
    Friend WithEvents lblNoFrames As System.Windows.Forms.Label
    Friend WithEvents lblCladdingThickness As System.Windows.Forms.Label
    Friend WithEvents lblSheetingDimension As System.Windows.Forms.Label
    Friend WithEvents lblFace13Length As System.Windows.Forms.Label
    Friend WithEvents lblApexHeight As System.Windows.Forms.Label
    Friend WithEvents lblFace24Length As System.Windows.Forms.Label
    Friend WithEvents grpWall As System.Windows.Forms.GroupBox
    Friend WithEvents txtVolume As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblVolume As System.Windows.Forms.Label
    Friend WithEvents lblWallHeight As System.Windows.Forms.Label
    Friend WithEvents txtGableHeight As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblGableHeight As System.Windows.Forms.Label
    Friend WithEvents txtWallHeight As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' The type is fully qualified because name lookup first searches the enclosing namespaces.
    ''' Evriria.Solrorel already holds a namespace called Sections, so a bare Sections would resolve
    ''' to that namespace before the Imports is consulted. The field has no initializer and no
    ''' WithEvents, so it is Nothing until assigned and raises no handled events.
    ''' </summary>
    Private _sections As Evriria.Solrorel.Sections.Sections

    Public Sub New()
        MyBase.New(2, 1, 3, "Building Project Wizard", "Building Dimensions", "Enter the dimensions of the building's roof and walls")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Fills the combos that ShowWindow selects from: one to ten frames, the catalogue's
        ' universal beams for the rafters, and its beams and columns for the wall columns.
        _sections = Evriria.Solrorel.Sections.Sections.SharedInstance
        For frames As Integer = 1 To 10
            cboNoFrames.Items.Add(frames.ToString)
        Next
        For Each section As Object In _sections.UniversalBeamSections
            cmbRoofRafterSection.Items.Add(section)
            cboOuterWallColumnSection.Items.Add(section)
            cboInnerWallColumnSection.Items.Add(section)
        Next
        For Each section As Object In _sections.UniversalColumnSections
            cboOuterWallColumnSection.Items.Add(section)
            cboInnerWallColumnSection.Items.Add(section)
        Next
    End Sub

End Class
