Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Schema
Imports System.Text
Imports System.IO
Imports System.Math

Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Configuration

''' <summary>
''' Holds the six sections of one exchange file as child objects whose Parent points back to
''' this instance. Import fills them from a schema-checked XML file, CopyToProject turns them
''' into a design project, CopyFromProject rewrites the purlin section from a project, and
''' Export writes all six sections out again. Progress events report on a scale from 0 to 1000,
''' and the purlin settings event lets the caller adjust or cancel the purlin part of a project
''' import.
''' </summary>
Public Class PortalTransfer

    ''' <summary>
    ''' Progress value sent with the final "complete" status. The section steps use multiples of
    ''' 125, so they reach at most 875 (7 × 125) before the final report jumps to this value.
    ''' </summary>
    Const _statusMaximum As Integer = 1000

    ''' <summary>
    ''' Raised by Import once at the start, once before each recognised section, and once at the
    ''' end. Sections missing from the file raise nothing, so a handler can see gaps in the
    ''' progress values, for example 125, 250, 500 and then 1000.
    ''' </summary>
    Public Event ImportStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer)
    ''' <summary>
    ''' Raised by Export for all six sections in a fixed order, because Export writes every
    ''' section whether or not it holds data.
    ''' </summary>
    Public Event ExportStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer)

    ''' <summary>
    ''' Raised once by CopyToProject, and only when the file holds restraints or purlins. A
    ''' handler edits the argument's purlin options and sets Handled. If no handler sets
    ''' Handled, CopyToProject returns "Import Cancelled" and builds no purlins.
    ''' </summary>
    Public Event RequestingImportedPurlinSettings(ByVal sender As Object, ByVal e As RequestingImportedPurlinSettingsEventArgs)

    ''' <summary>
    ''' Protected so a derived class can override it to supply purlin options without attaching
    ''' a handler. It raises the event with this instance as sender.
    ''' </summary>
    Protected Sub OnRequestingImportedPurlinSettings(e As RequestingImportedPurlinSettingsEventArgs)
        RaiseEvent RequestingImportedPurlinSettings(Me, e)
    End Sub

    '********************************************************************************
    Public Shared Property SharedInstance() As PortalTransfer
        Get
            ' The instance is created on the first read when none has been assigned. Assigning
            ' Nothing makes the next read create a fresh, cleared instance.
            If _sharedInstance Is Nothing Then
                _sharedInstance = New PortalTransfer()
            End If
            Return _sharedInstance
        End Get
        Set(ByVal Value As PortalTransfer)
            _sharedInstance = Value
        End Set
    End Property

    Private Shared _sharedInstance As PortalTransfer

    '********************************************************************************
    Public Property TransferDocument() As String
        Get
            Return _transferDocument
        End Get
        Set(ByVal Value As String)
            _transferDocument = Value
        End Set
    End Property

    ''' <summary>
    ''' Path of the last file passed to Import (only once the file is known to exist) or to
    ''' Export. CopyToProjectHeader stores it as ProjectPath, and CopyToProject stores it as
    ''' PortalTransferPath on success.
    ''' </summary>
    Private _transferDocument As String

    '********************************************************************************
    Public Property General() As General
        Get
            Return _general
        End Get
        Set(ByVal Value As General)
            _general = Value
        End Set
    End Property

    ''' <summary>
    ''' General section. It supplies project references, a change-control timestamp, loads,
    ''' site, wind and snow data to the project copies. Clear replaces the object, so a
    ''' reference taken before an Import keeps the old data.
    ''' </summary>
    Private _general As General

    '********************************************************************************
    Public Property FrameGeometry() As FrameGeometry
        Get
            Return _frameGeometry
        End Get
        Set(ByVal Value As FrameGeometry)
            _frameGeometry = Value
        End Set
    End Property

    ''' <summary>
    ''' Frame geometry section. Every grid line, rafter, column, hip raker and jack rafter
    ''' lookup in CopyToProject, CopyFromProject and RoofRafterSectionName goes through this
    ''' object.
    ''' </summary>
    Private _frameGeometry As FrameGeometry

    '********************************************************************************
    Public Property RestraintList() As RestraintList
        Get
            Return _restraintList
        End Get
        Set(ByVal Value As RestraintList)
            _restraintList = Value
        End Set
    End Property

    ''' <summary>
    ''' Restraint section. Its per-member lists supply cladding dimensions when a rafter has no
    ''' purlins, and restraint positions become purlin runs when no purlins could be built from
    ''' the file.
    ''' </summary>
    Private _restraintList As RestraintList

    '********************************************************************************
    Public Property PurlinList() As PurlinList
        Get
            Return _purlinList
        End Get
        Set(ByVal Value As PurlinList)
            _purlinList = Value
        End Set
    End Property

    ''' <summary>
    ''' Purlin section, holding per-support-member lists looked up by member id. CopyToProject
    ''' reads it to build bay purlins, and CopyFromProject clears and refills the lists of the
    ''' rafters it writes to.
    ''' </summary>
    Private _purlinList As PurlinList

    '********************************************************************************
    Public Property RailList() As RailList
        Get
            Return _railList
        End Get
        Set(ByVal Value As RailList)
            _railList = Value
        End Set
    End Property

    ''' <summary>
    ''' Rail section. It is read only through RailMaximumSheetingDimension_mm, which supplies
    ''' wall sheeting dimensions for the column a rafter starts on.
    ''' </summary>
    Private _railList As RailList

    '********************************************************************************
    Public Property EavesBeamList() As EavesBeamList
        Get
            Return _eavesBeamList
        End Get
        Set(ByVal Value As EavesBeamList)
            _eavesBeamList = Value
        End Set
    End Property

    ''' <summary>
    ''' Eaves beam section. Here it is only imported, exported and included in the coordinate
    ''' extents.
    ''' </summary>
    Private _eavesBeamList As EavesBeamList

    '****************************************************************************************************
    Public ReadOnly Property RoofType() As BuildingDimensions.RoofTypes
        Get
            ' Double.MinValue marks that no left-hand (face 1) or right-hand (face 3) rafter
            ' pitch has been seen yet.
            Dim rafterPitchFace1 As Double = Double.MinValue
            Dim rafterPitchFace3 As Double = Double.MinValue

            ' Any hip raker makes the roof Hipped, whatever the rafters are.
            If _frameGeometry.HipRakerList.Count > 0 Then
                Return BuildingDimensions.RoofTypes.Hipped
            End If

            ' The first monopitch rafter returns at once. Otherwise the scan keeps the most
            ' recent left and right pitches and stops as soon as both have been seen, so later
            ' rafters are never examined.
            For Each roofRafter As Rafter In _frameGeometry.RafterList

                Select Case roofRafter.MemberType
                    Case Rafter.MemberTypes.MonopitchRafter
                        Return BuildingDimensions.RoofTypes.MonoPitched
                    Case Rafter.MemberTypes.LHRafter
                        rafterPitchFace1 = roofRafter.Pitch_degrees
                    Case Rafter.MemberTypes.RHRafter
                        rafterPitchFace3 = roofRafter.Pitch_degrees
                End Select

                If rafterPitchFace1 <> Double.MinValue AndAlso rafterPitchFace3 <> Double.MinValue Then
                    Exit For
                End If

            Next

            ' When there are no left or right rafters at all (for example only mansard or
            ' flat-roof rafter types), the roof is reported Flat.
            If rafterPitchFace1 = Double.MinValue AndAlso rafterPitchFace3 = Double.MinValue Then
                Return BuildingDimensions.RoofTypes.FlatWithSharpEaves
            End If

            ' Both pitches must be under 6 degrees for Flat. A missing side still holds
            ' Double.MinValue, which counts as under 6. So a lone left rafter at 3 degrees
            ' gives Flat, while pitches of 5 and 8 degrees give Pitched.
            If rafterPitchFace1 < 6 AndAlso rafterPitchFace3 < 6 Then
                Return BuildingDimensions.RoofTypes.FlatWithSharpEaves
            End If

            Return BuildingDimensions.RoofTypes.DuoPitched
        End Get
    End Property

    '********************************************************************************
    Public Sub New()

        ' Clear creates every section object, so the section properties never return Nothing
        ' after construction unless a caller assigns Nothing.
        Clear()

    End Sub

    '********************************************************************************
    Public Sub New(ByVal transferDocument As String, ByVal transferSchema As String)

        ' Runs the parameterless constructor first so the sections exist before Import fills
        ' them. Import's Boolean result is discarded, so a missing file leaves an empty
        ' instance with no error raised.
        Me.New()

        Import(transferDocument, transferSchema)

    End Sub

    '********************************************************************************
    Public Sub Clear()

        ' Replaces each section with a new object and sets its Parent. Old objects are never
        ' reused, so any outside reference to a previous section keeps stale data.
        _general = New General()
        _general.Parent = Me

        _frameGeometry = New FrameGeometry()
        _frameGeometry.Parent = Me

        _restraintList = New RestraintList()
        _restraintList.Parent = Me

        _purlinList = New PurlinList()
        _purlinList.Parent = Me

        _railList = New RailList()
        _railList.Parent = Me

        _eavesBeamList = New EavesBeamList()
        _eavesBeamList.Parent = Me

    End Sub

    '********************************************************************************
    Public Function Import(ByVal transferDocument As String, ByVal transferSchema As String) As Boolean

        ' OK is never changed, so the result is True whenever the file exists and loading does
        ' not throw.
        Dim OK As Boolean = True

        ' A missing file returns before Clear, so the previously loaded sections and path stay
        ' untouched.
        If Not File.Exists(transferDocument) Then Return False

        'Clear members
        Clear()

        _transferDocument = transferDocument

        ' Step size for progress values. The section steps use multiples 2 to 7, giving 250 to
        ' 875.
        Dim increment As Integer = 125

        RaiseEvent ImportStatusUpdate("Importing", increment * 1)

        'create document object in memory
        Dim xmlDoc As New XmlDocument()

        'load .xml file into reader object for reading
        Dim reader As New XmlTextReader(transferDocument)
        ' With no resolver, the reader does not fetch external resources such as DTDs or
        ' entities that the file refers to.
        reader.XmlResolver = Nothing

        'create validating reader for validating .xml file against .xsd schema
        Dim validatingReader As New XmlValidatingReader(reader)

        'create reader for .xsd schema file
        Dim schemaReader As XmlTextReader = New XmlTextReader(transferSchema)

        Try

        'add .xsd file to validating reader and define type of validation
        With validatingReader
            ' The validating reader also gets no resolver. Adding the schema with a Nothing
            ' namespace makes it register under the schema's own target namespace.
            .XmlResolver = Nothing
            .Schemas.Add(Nothing, schemaReader)
            ' Schema validation reports problems through the handler below. Because a handler
            ' is attached, validation errors do not throw, so an invalid document still loads
            ' and only malformed XML aborts Load.
            .ValidationType = ValidationType.Schema
            'tell validating reader what to do in case of validation errors
            AddHandler .ValidationEventHandler, AddressOf ImportValidationHandler
        End With

        'load .xml file into xmlDoc variable representing the entire .xml file 
        'and validate .xml file against .xsd schema specified in validatingReader
        xmlDoc.Load(validatingReader)

        Dim childNode As XmlNode
        Dim grandChildNode As XmlNode

        ' Only a top-level node whose full Name (including any prefix) is exactly
        ' "PortalTransfer" is read. Other top-level nodes, such as the XML declaration or
        ' comments, are skipped.
        For Each childNode In xmlDoc.ChildNodes
            Select Case childNode.Name
                Case "PortalTransfer"
                    ' Each section element's children go to that section's Import together
                    ' with this instance. Unknown element names are ignored, and a repeated
                    ' section calls the same object's Import a second time.
                    For Each grandChildNode In childNode.ChildNodes
                        Select Case grandChildNode.Name
                            Case "General"
                                RaiseEvent ImportStatusUpdate("Importing General Section", increment * 2)
                                _general.Import(Me, grandChildNode.ChildNodes)
                            Case "FrameGeometry"
                                RaiseEvent ImportStatusUpdate("Importing Frame Geometry Section", increment * 3)
                                _frameGeometry.Import(Me, grandChildNode.ChildNodes)
                            Case "RestraintList"
                                RaiseEvent ImportStatusUpdate("Importing Restraint List Section", increment * 4)
                                _restraintList.Import(Me, grandChildNode.ChildNodes)
                            Case "PurlinList"
                                RaiseEvent ImportStatusUpdate("Importing Purlin List Section", increment * 5)
                                _purlinList.Import(Me, grandChildNode.ChildNodes)
                            Case "RailList"
                                RaiseEvent ImportStatusUpdate("Importing Rail List Section", increment * 6)
                                _railList.Import(Me, grandChildNode.ChildNodes)
                            Case "EavesBeamList"
                                RaiseEvent ImportStatusUpdate("Importing EavesBeam List Section", increment * 7)
                                _eavesBeamList.Import(Me, grandChildNode.ChildNodes)
                        End Select
                    Next
            End Select
        Next

        Finally
            ' The document is fully in memory by now, so the file readers can be closed.
            schemaReader.Close()
            reader.Close()
        End Try

        ' Sent even when no section was recognised, so reaching the maximum only means the
        ' load finished.
        RaiseEvent ImportStatusUpdate("Import complete", _statusMaximum)


        Return OK


    End Function

    '*********************************************************************************

    Public Shared Sub ImportValidationHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Console.WriteLine("***Validation error")
        Console.WriteLine("Severity:{0}", e.Severity)
        Console.WriteLine("Message:{0}", e.Message)
    End Sub

    '********************************************************************************
    Public Sub Export(ByVal transferDocument As String)

        ' Same step size as Import, so the export progress values line up with the import
        ' ones.
        Dim increment As Integer = 125

        ' The path is recorded before writing, so it changes even if writing later fails.
        _transferDocument = transferDocument

        RaiseEvent ExportStatusUpdate("Exporting", increment * 1)

        ' Creates or overwrites the target file with UTF-8 encoding.
        Dim writer As New XmlTextWriter(transferDocument, Encoding.UTF8)

        With writer
            .Formatting = Formatting.Indented

            .WriteStartDocument()
            ' Opens the root element in the schema namespace. Each section writes its own
            ' element inside it, and the root stays open until WriteEndDocument.
            .WriteStartElement("PortalTransfer", "http://tempuri.org/XMLSchema.xsd")

            ' A fixed descriptive comment is written as the first child of the root, before
            ' any section.
            .WriteComment("Open standard for information exchange between" + vbCrLf +
                          "Portal Frame Design software and Purlin/Rail Manufacturers" + vbCrLf +
                          "Version 1.0.1 Developed by CSC (UK) Ltd and Fabrikam Purlin Systems")

            ' Sections are written in a fixed order through the shared writer, so each
            ' section's Export must close every element it opens or later sections nest
            ' wrongly.
            RaiseEvent ExportStatusUpdate("Exporting General Section", increment * 2)
            _general.Export(writer)

            RaiseEvent ExportStatusUpdate("Exporting Frame Geometry Section", increment * 3)
            _frameGeometry.Export(writer)

            RaiseEvent ExportStatusUpdate("Exporting Restraint List Section", increment * 4)
            _restraintList.Export(writer)

            RaiseEvent ExportStatusUpdate("Exporting Purlin List Section", increment * 5)
            _purlinList.Export(writer)

            RaiseEvent ExportStatusUpdate("Exporting Rail List Section", increment * 6)
            _railList.Export(writer)

            RaiseEvent ExportStatusUpdate("Exporting EavesBeam List Section", increment * 7)
            _eavesBeamList.Export(writer)

            ' WriteEndDocument closes the still-open root element. Flush and Close then push
            ' the text to disk and release the file.
            .WriteEndDocument()
            .Flush()
            .Close()
        End With

        RaiseEvent ExportStatusUpdate("Export complete", _statusMaximum)

    End Sub

#Region "Property Functions"
    '********************************************************************************
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get

            ' Starts at Double.MaxValue so any section's value lowers it. For example, a frame
            ' minimum of 0 and a purlin minimum of -150 give -150.
            Dim result As Double = Double.MaxValue

            result = Min(result, _frameGeometry.MinimumXCoordinate_mm)
            result = Min(result, _purlinList.MinimumXCoordinate_mm)
            result = Min(result, _railList.MinimumXCoordinate_mm)
            result = Min(result, _eavesBeamList.MinimumXCoordinate_mm)

            ' If every section left the start value untouched, 0 is returned instead of
            ' Double.MaxValue.
            If result = Double.MaxValue Then result = 0

            Return result

        End Get
    End Property

    '********************************************************************************
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get

            ' Same pattern as the X minimum, taken over the Y extents of all four geometric
            ' sections, with 0 when none lowers it.
            Dim result As Double = Double.MaxValue

            result = Min(result, _frameGeometry.MinimumYCoordinate_mm)
            result = Min(result, _purlinList.MinimumYCoordinate_mm)
            result = Min(result, _railList.MinimumYCoordinate_mm)
            result = Min(result, _eavesBeamList.MinimumYCoordinate_mm)

            If result = Double.MaxValue Then result = 0

            Return result

        End Get
    End Property

    '********************************************************************************
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get

            ' Same pattern again for Z, so an empty transfer reports 0 rather than
            ' Double.MaxValue.
            Dim result As Double = Double.MaxValue

            result = Min(result, _frameGeometry.MinimumZCoordinate_mm)
            result = Min(result, _purlinList.MinimumZCoordinate_mm)
            result = Min(result, _railList.MinimumZCoordinate_mm)
            result = Min(result, _eavesBeamList.MinimumZCoordinate_mm)

            If result = Double.MaxValue Then result = 0

            Return result

        End Get
    End Property

    '********************************************************************************
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get

            ' Starts at Double.MinValue so any section's value raises it. For example, frame
            ' 30000 and eaves beams 30150 give 30150.
            Dim result As Double = Double.MinValue

            result = Max(result, _frameGeometry.MaximumXCoordinate_mm)
            result = Max(result, _purlinList.MaximumXCoordinate_mm)
            result = Max(result, _railList.MaximumXCoordinate_mm)
            result = Max(result, _eavesBeamList.MaximumXCoordinate_mm)

            ' If no section raised the start value, 0 is returned instead of Double.MinValue.
            If result = Double.MinValue Then result = 0

            Return result

        End Get
    End Property

    '********************************************************************************
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get

            ' Same maximum pattern over the Y extents, with 0 when nothing raises it.
            Dim result As Double = Double.MinValue

            result = Max(result, _frameGeometry.MaximumYCoordinate_mm)
            result = Max(result, _purlinList.MaximumYCoordinate_mm)
            result = Max(result, _railList.MaximumYCoordinate_mm)
            result = Max(result, _eavesBeamList.MaximumYCoordinate_mm)

            If result = Double.MinValue Then result = 0

            Return result

        End Get
    End Property

    '********************************************************************************
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get

            ' Same maximum pattern over the Z extents, with 0 when nothing raises it.
            Dim result As Double = Double.MinValue

            result = Max(result, _frameGeometry.MaximumZCoordinate_mm)
            result = Max(result, _purlinList.MaximumZCoordinate_mm)
            result = Max(result, _railList.MaximumZCoordinate_mm)
            result = Max(result, _eavesBeamList.MaximumZCoordinate_mm)

            If result = Double.MinValue Then result = 0

            Return result

        End Get
    End Property
#End Region

#Region "Import methods for CSC link"

    'Used to populate ProjectHeader
    '********************************************************************************
    Public Sub CopyToProjectHeader(ByVal destinationObject As ProjectHeader)

        ' The stored path is Nothing if this instance has never imported or exported.
        destinationObject.ProjectPath = _transferDocument

        ' Reference fields are copied as they stand, with no trimming or defaults.
        With General.ProjectReferences
            destinationObject.JobNumber = .JobNumber
            destinationObject.Title = .Title
            destinationObject.Structure = .StructureDetails
            destinationObject.Engineer = .Engineer
        End With

        destinationObject.Client = ""   'No client info available to import in transfer file format
        destinationObject.Notes = ""    'No notes available to import in transfer file format

        ' Created is the earliest of the six section timestamps. DateMin treats
        ' DateTime.MinValue as unset, so an unset timestamp never wins. If all six are unset,
        ' the start value DateTime.MaxValue survives and becomes Created.
        Dim created As DateTime = DateTime.MaxValue
        created = DateMin(created, General.ChangeControl.TimeStamp)
        created = DateMin(created, FrameGeometry.ChangeControl.TimeStamp)
        created = DateMin(created, RestraintList.ChangeControl.TimeStamp)
        created = DateMin(created, PurlinList.ChangeControl.TimeStamp)
        created = DateMin(created, RailList.ChangeControl.TimeStamp)
        created = DateMin(created, EavesBeamList.ChangeControl.TimeStamp)
        destinationObject.Created = created

        ' LastModified is the latest of the six timestamps. Starting at DateTime.MinValue
        ' makes the first set timestamp the initial value. If all six are unset, the result
        ' stays DateTime.MinValue.
        Dim lastModified As DateTime = DateTime.MinValue
        lastModified = DateMax(lastModified, General.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, FrameGeometry.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, RestraintList.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, PurlinList.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, RailList.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, EavesBeamList.ChangeControl.TimeStamp)
        destinationObject.LastModified = lastModified

    End Sub

    'Used to populate new Project
    '********************************************************************************
    Public Function CopyToProject(ByVal destinationObject As Project) As String

        'Header properties
        With General.ProjectReferences
            ' Fills the same header fields as CopyToProjectHeader except the path. The path is
            ' only stored as PortalTransferPath once the whole import succeeds.
            destinationObject.JobNumber = .JobNumber
            destinationObject.Title = .Title
            destinationObject.Structure = .StructureDetails
            destinationObject.Engineer = .Engineer
        End With

        destinationObject.Client = ""   'No client info available to import in transfer file format
        destinationObject.Notes = ""    'No notes available to import in transfer file format

        Dim created As DateTime = DateTime.MaxValue
        created = DateMin(created, General.ChangeControl.TimeStamp)
        created = DateMin(created, FrameGeometry.ChangeControl.TimeStamp)
        created = DateMin(created, RestraintList.ChangeControl.TimeStamp)
        created = DateMin(created, PurlinList.ChangeControl.TimeStamp)
        created = DateMin(created, RailList.ChangeControl.TimeStamp)
        created = DateMin(created, EavesBeamList.ChangeControl.TimeStamp)
        destinationObject.Created = created

        Dim lastModified As DateTime = DateTime.MinValue
        lastModified = DateMax(lastModified, General.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, FrameGeometry.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, RestraintList.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, PurlinList.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, RailList.ChangeControl.TimeStamp)
        lastModified = DateMax(lastModified, EavesBeamList.ChangeControl.TimeStamp)
        destinationObject.LastModified = lastModified

        'Start on building dimensions import
        Dim errorMessage As String

        ' Roof sheeting dimension excluding half the rafter depth. It is overwritten for each
        ' rafter, then set again from the tallest frame, and then used to limit the purlin
        ' section depth.
        Dim importedRoofSheetingDimension_mm As Double

        ' Section catalogue used to turn rafter, column and purlin section names into depths.
        Dim allSections As Sections.Sections = Sections.Sections.SharedInstance

        ' Holds one ArrayList per grid line. Each inner list holds that grid line's spans
        ' across the building, as BuildingDimensionsFrame objects in sorted rafter order.
        Dim dimensionFrameArrayList As ArrayList = New ArrayList

        Dim bdfArrayList As New ArrayList

        ' Collects one span. A left-hand rafter fills the first half, and a right-hand,
        ' monopitch, flat right-hand or first right mansard rafter completes it, adds it to
        ' the grid line's list and starts a new one.
        Dim bdf As New BuildingDimensionsFrame

        ' Largest span count found on any grid line. Every grid line must reach the same count
        ' or the import aborts.
        Dim noOfFrames As Integer

        For Each sourceGridLine As GridLine In _frameGeometry.GridLineList

            Dim _mansardRafter1ArrayList As ArrayList = New ArrayList

            ' Only rafters whose start X equals the grid line distance exactly are taken.
            ' There is no tolerance, so 0.001 mm of difference leaves a rafter out.
            For Each roofRafter As Rafter In _frameGeometry.RafterList

                If roofRafter.StartCoordinates_mm.x = sourceGridLine.DistanceAlongBuilding_mm Then
                    _mansardRafter1ArrayList.Add(roofRafter)
                End If

            Next

            ' Sorting uses the rafter type's own ordering. The span building below needs each
            ' span's left rafter to come before its right rafter.
            _mansardRafter1ArrayList.Sort()

            For Each roofRafter As Rafter In _mansardRafter1ArrayList

                Dim apexHt As Single
                Dim maxZCoord As Single
                Dim outerWallColumnSectionDepthRC As Single
                Dim innerWallColumnSectionDepthRC As Single
                Dim wallFace1SheetingDimensionRC As Double
                Dim wallFace3SheetingDimensionRC As Double
                Dim apexSideIntercept As Double
                Dim wallTopSideIntercept As Double

                Select Case roofRafter.MemberType
                    Case Rafter.MemberTypes.LHRafter

                        maxZCoord = roofRafter.MaximumZCoordinate_mm

                        ' Holds half the rafter's section depth. The catalogue lookup result
                        ' is used without a Nothing check, so the rafter's section must be in
                        ' the catalogue.
                        outerWallColumnSectionDepthRC = allSections.UniversalSection(roofRafter.SectionName).SectionDepth_mm / 2

                        ' Purlin sheeting dimensions include half the rafter depth, while
                        ' restraint cladding dimensions do not. The fallback therefore adds
                        ' half the depth so the subtraction below treats both alike. For
                        ' example, purlins at 300 on a 500-deep rafter give 50, and cladding
                        ' of 60 with no purlins gives 60.
                        Dim roofSheetingDimension As Double = PurlinMaximumSheetingDimension_mm(roofRafter.MemberId)
                        If roofSheetingDimension = Double.MinValue Then
                            roofSheetingDimension = MaximumCladdingDimension_mm(roofRafter.MemberId)
                            If roofSheetingDimension = Double.MinValue Then
                                roofSheetingDimension = 0
                            End If
                            roofSheetingDimension += outerWallColumnSectionDepthRC
                        End If
                        importedRoofSheetingDimension_mm = roofSheetingDimension - outerWallColumnSectionDepthRC

                        ' The column is found by the rafter's start X and Y, so the left
                        ' rafter of a span must start at the column top position.
                        Dim frameColumn As Column = _frameGeometry.ColumnList(roofRafter.StartCoordinates_mm.x, roofRafter.StartCoordinates_mm.y)

                        ' When the column or its section is missing, this rafter leaves the
                        ' span's wall and apex values unchanged, but the pitch and origin
                        ' below are still set.
                        If frameColumn IsNot Nothing Then

                            Dim columnSection As UniversalSection = allSections.UniversalSection(frameColumn.SectionName)

                            If columnSection IsNot Nothing Then

                                innerWallColumnSectionDepthRC = columnSection.SectionDepth_mm / 2

                                ' The wall sheeting comes from rails on this column. Without
                                ' rails, the project's current face 3 value plus half the
                                ' column depth is used, so the subtraction gives back the
                                ' project's value unchanged.
                                Dim wallFace1SheetingDimension As Double = RailMaximumSheetingDimension_mm(frameColumn.MemberId)
                                If wallFace1SheetingDimension = Double.MinValue Then
                                    wallFace1SheetingDimension =
                                        destinationObject.BuildingDimensions.WallFace3SheetingDimension_mm +
                                        innerWallColumnSectionDepthRC
                                End If
                                wallFace1SheetingDimensionRC = wallFace1SheetingDimension - innerWallColumnSectionDepthRC

                                ' The roof build-up stack: cladding thickness plus sheeting
                                ' dimension plus half the rafter depth. It is passed as the
                                ' roof offset, and the wall stack below is passed as the face
                                ' offset.
                                apexSideIntercept =
                                    bdf.RoofCladdingThickness_mm +
                                    importedRoofSheetingDimension_mm +
                                    outerWallColumnSectionDepthRC

                                wallTopSideIntercept =
                                    bdf.WallFace3CladdingThickness_mm +
                                    wallFace1SheetingDimensionRC +
                                    innerWallColumnSectionDepthRC

                                ' For a pitched rafter, the apex is the rafter's top Z plus
                                ' the roof stack divided by the cosine of the pitch. For
                                ' example, 6000 + 300 / cos 10° ≈ 6304.6.
                                apexHt =
                                    ApexHeightFromRafterSlopeTop_mm(
                                        maxZCoord,
                                        BuildingDimensions.RoofTypes.DuoPitched,
                                        roofRafter.Pitch_degrees,
                                        apexSideIntercept,
                                        wallTopSideIntercept)

                                ' The face 3 sheeting and outer column name are overwritten by
                                ' each left rafter of the span, even when its apex is not the
                                ' higher one.
                                bdf.OuterWallColumnSectionName = frameColumn.SectionName
                                bdf.WallFace3SheetingDimension_mm = wallFace1SheetingDimension - innerWallColumnSectionDepthRC

                                ' The rafter with the higher apex supplies the span's apex,
                                ' rafter section, roof sheeting and wall height. For a pitched
                                ' span the gable height simply equals the wall height.
                                If apexHt > bdf.ApexHeight_mm Then
                                    bdf.ApexHeight_mm = apexHt
                                    bdf.RoofRafterSectionName = roofRafter.SectionName
                                    bdf.RoofSheetingDimension_mm = importedRoofSheetingDimension_mm
                                    bdf.WallHeight_mm =
                                        WallHeightFromColumnTop_mm(
                                            frameColumn.MaximumZCoordinate_mm,
                                            roofRafter.Pitch_degrees,
                                            apexSideIntercept,
                                            wallTopSideIntercept,
                                            outerWallColumnSectionDepthRC,
                                            innerWallColumnSectionDepthRC)
                                    bdf.GableHeight_mm = bdf.WallHeight_mm
                                End If

                            End If
                        End If

                        ' The span origin is the grid line distance in X, the lower end of the
                        ' rafter in Y, and 0 in Z. The right rafter's width is later measured
                        ' from this Y.
                        bdf.Face3RoofPitch_degrees = roofRafter.Pitch_degrees
                        bdf.Origin_mm =
                            New Point3DF(CType(sourceGridLine.DistanceAlongBuilding_mm, Single),
                                         CType(System.Math.Min(roofRafter.StartCoordinates_mm.y,
                                                               roofRafter.EndCoordinates_mm.y), Single),
                                         0.0)

                    ' Mirrors the left-hand case using face 1 values and the inner column
                    ' name, then completes and stores the span.
                    Case Rafter.MemberTypes.RHRafter

                        maxZCoord = roofRafter.MaximumZCoordinate_mm

                        outerWallColumnSectionDepthRC = allSections.UniversalSection(roofRafter.SectionName).SectionDepth_mm / 2

                        Dim roofSheetingDimension As Double = PurlinMaximumSheetingDimension_mm(roofRafter.MemberId)
                        If roofSheetingDimension = Double.MinValue Then
                            roofSheetingDimension = MaximumCladdingDimension_mm(roofRafter.MemberId)
                            If roofSheetingDimension = Double.MinValue Then
                                roofSheetingDimension = 0
                            End If
                            roofSheetingDimension += outerWallColumnSectionDepthRC
                        End If
                        importedRoofSheetingDimension_mm = roofSheetingDimension - outerWallColumnSectionDepthRC

                        Dim frameColumn As Column = _frameGeometry.ColumnList(roofRafter.StartCoordinates_mm.x, roofRafter.StartCoordinates_mm.y)

                        If frameColumn IsNot Nothing Then

                            Dim columnSection As UniversalSection = allSections.UniversalSection(frameColumn.SectionName)

                            If columnSection IsNot Nothing Then

                                innerWallColumnSectionDepthRC = columnSection.SectionDepth_mm / 2

                                Dim wallFace3SheetingDimension As Double = RailMaximumSheetingDimension_mm(frameColumn.MemberId)
                                If wallFace3SheetingDimension = Double.MinValue Then
                                    wallFace3SheetingDimension =
                                        destinationObject.BuildingDimensions.WallFace1SheetingDimension_mm +
                                        innerWallColumnSectionDepthRC
                                End If
                                ' CSng rounds the wall offset to single precision before it
                                ' enters the side stack.
                                wallFace3SheetingDimensionRC = CSng(wallFace3SheetingDimension - innerWallColumnSectionDepthRC)

                                apexSideIntercept =
                                    bdf.RoofCladdingThickness_mm +
                                    importedRoofSheetingDimension_mm +
                                    outerWallColumnSectionDepthRC

                                wallTopSideIntercept =
                                    bdf.WallFace1CladdingThickness_mm +
                                    wallFace3SheetingDimensionRC +
                                    innerWallColumnSectionDepthRC

                                apexHt =
                                    ApexHeightFromRafterSlopeTop_mm(
                                        maxZCoord,
                                        BuildingDimensions.RoofTypes.DuoPitched,
                                        roofRafter.Pitch_degrees,
                                        apexSideIntercept,
                                        wallTopSideIntercept)

                                bdf.InnerWallColumnSectionName = frameColumn.SectionName
                                bdf.WallFace1SheetingDimension_mm = wallFace3SheetingDimension - innerWallColumnSectionDepthRC

                                If apexHt > bdf.ApexHeight_mm Then
                                    bdf.ApexHeight_mm = apexHt
                                    bdf.RoofRafterSectionName = roofRafter.SectionName
                                    bdf.RoofSheetingDimension_mm = importedRoofSheetingDimension_mm
                                    bdf.WallHeight_mm =
                                        WallHeightFromColumnTop_mm(
                                            frameColumn.MaximumZCoordinate_mm,
                                            roofRafter.Pitch_degrees,
                                            apexSideIntercept,
                                            wallTopSideIntercept,
                                            outerWallColumnSectionDepthRC,
                                            innerWallColumnSectionDepthRC)
                                    bdf.GableHeight_mm = bdf.WallHeight_mm
                                End If

                            End If
                        End If

                        bdf.Face1RoofPitch_degrees = roofRafter.Pitch_degrees
                        bdf.RoofType = BuildingDimensions.RoofTypes.DuoPitched
                        ' The width runs from the origin Y set by the span's left rafter to
                        ' this rafter's highest Y. With no left rafter before it, the origin
                        ' is whatever a fresh frame object holds.
                        bdf.Width_mm = roofRafter.MaximumYCoordinate_mm - bdf.Origin_mm.Y
                        ' The completed span is stored and a new frame object started, so the
                        ' next left rafter cannot change this one.
                        bdfArrayList.Add(bdf)
                        bdf = New BuildingDimensionsFrame

                    ' A monopitch rafter forms a whole span by itself, with a column at each
                    ' end.
                    Case Rafter.MemberTypes.MonopitchRafter

                        maxZCoord = roofRafter.MaximumZCoordinate_mm

                        outerWallColumnSectionDepthRC = allSections.UniversalSection(roofRafter.SectionName).SectionDepth_mm / 2

                        Dim roofSheetingDimension As Double = PurlinMaximumSheetingDimension_mm(roofRafter.MemberId)
                        If roofSheetingDimension = Double.MinValue Then
                            roofSheetingDimension = MaximumCladdingDimension_mm(roofRafter.MemberId)
                            If roofSheetingDimension = Double.MinValue Then
                                roofSheetingDimension = 0
                            End If
                            roofSheetingDimension += outerWallColumnSectionDepthRC
                        End If
                        importedRoofSheetingDimension_mm = roofSheetingDimension - outerWallColumnSectionDepthRC
                        ' For monopitch, the roof stack is held in wallTopSideIntercept and
                        ' passed as the roof offset for both wall heights and for the apex.
                        wallTopSideIntercept = bdf.RoofCladdingThickness_mm + importedRoofSheetingDimension_mm + outerWallColumnSectionDepthRC

                        ' Both end columns and their catalogue sections are used without
                        ' Nothing checks, so each monopitch rafter needs a catalogued column
                        ' at its start and at its end.
                        Dim column1 As Column = _frameGeometry.ColumnList(roofRafter.StartCoordinates_mm.x, roofRafter.StartCoordinates_mm.y)
                        Dim column1SectionDepthRC As Single = allSections.UniversalSection(column1.SectionName).SectionDepth_mm / 2
                        Dim column1WallFace3SheetingDimension As Double = RailMaximumSheetingDimension_mm(column1.MemberId)
                        If column1WallFace3SheetingDimension = Double.MinValue Then
                            column1WallFace3SheetingDimension =
                                destinationObject.BuildingDimensions.WallFace3SheetingDimension_mm +
                                column1SectionDepthRC
                        End If
                        Dim column1WallFace3SheetingDimensionRC As Single = column1WallFace3SheetingDimension - column1SectionDepthRC
                        bdf.OuterWallColumnSectionName = column1.SectionName
                        Dim sideIntercept1 As Double =
                            bdf.WallFace3CladdingThickness_mm +
                            column1WallFace3SheetingDimensionRC +
                            column1SectionDepthRC

                        ' Wall height at the start column, using the face 3 stack as the face
                        ' offset.
                        Dim wallHeight1 As Single =
                            WallHeightFromColumnTop_mm(column1.MaximumZCoordinate_mm,
                                                       roofRafter.Pitch_degrees,
                                                       wallTopSideIntercept,
                                                       sideIntercept1,
                                                       outerWallColumnSectionDepthRC,
                                                       column1SectionDepthRC)

                        bdf.WallFace3SheetingDimension_mm = column1WallFace3SheetingDimension - column1SectionDepthRC

                        Dim column2 As Column = _frameGeometry.ColumnList(roofRafter.EndCoordinates_mm.x, roofRafter.EndCoordinates_mm.y)
                        Dim column2SectionDepthRC As Single = allSections.UniversalSection(column2.SectionName).SectionDepth_mm / 2
                        Dim column2WallFace1SheetingDimension As Double = RailMaximumSheetingDimension_mm(column2.MemberId)
                        If column2WallFace1SheetingDimension = Double.MinValue Then
                            column2WallFace1SheetingDimension = destinationObject.BuildingDimensions.WallFace1SheetingDimension_mm + column2SectionDepthRC
                        End If
                        Dim column2WallFace1SheetingDimensionRC As Single = column2WallFace1SheetingDimension - column2SectionDepthRC
                        bdf.InnerWallColumnSectionName = column2.SectionName
                        Dim sideIntercept2 As Double = bdf.WallFace1CladdingThickness_mm + column2WallFace1SheetingDimensionRC + column2SectionDepthRC
                        ' Wall height at the end column, using the face 1 stack as the face
                        ' offset.
                        Dim wallHeight2 As Single =
                            WallHeightFromColumnTop_mm(column2.MaximumZCoordinate_mm,
                                                       roofRafter.Pitch_degrees,
                                                       wallTopSideIntercept,
                                                       sideIntercept2,
                                                       outerWallColumnSectionDepthRC,
                                                       column2SectionDepthRC)

                        bdf.WallFace1SheetingDimension_mm = column2WallFace1SheetingDimension - column2SectionDepthRC

                        ' The lower end becomes the wall height and the higher end the gable
                        ' height. For example, 5000 and 7000 give a wall of 5000 and a gable
                        ' of 7000.
                        If wallHeight2 > wallHeight1 Then
                            bdf.WallHeight_mm = wallHeight1
                            bdf.GableHeight_mm = wallHeight2
                        Else
                            bdf.WallHeight_mm = wallHeight2
                            bdf.GableHeight_mm = wallHeight1
                        End If

                        'Set apexSideIntercept to the WallFace with the highest top
                        If roofRafter.StartCoordinates_mm.z > roofRafter.EndCoordinates_mm.z Then
                            ' Monopitch adds tan(pitch) times the face stack of the higher
                            ' end. For example, 7000 + 300 / cos 5° + tan 5° × 450 ≈ 7340.5.
                            apexHt = ApexHeightFromRafterSlopeTop_mm(maxZCoord,
                                                                     BuildingDimensions.RoofTypes.MonoPitched,
                                                                     roofRafter.Pitch_degrees,
                                                                     wallTopSideIntercept,
                                                                     sideIntercept1)
                        Else
                            apexHt = ApexHeightFromRafterSlopeTop_mm(maxZCoord,
                                                                     BuildingDimensions.RoofTypes.MonoPitched,
                                                                     roofRafter.Pitch_degrees,
                                                                     wallTopSideIntercept,
                                                                     sideIntercept2)
                        End If

                        bdf.ApexHeight_mm = apexHt
                        bdf.RoofRafterSectionName = roofRafter.SectionName
                        bdf.RoofSheetingDimension_mm = importedRoofSheetingDimension_mm
                        ' Monopitch keeps its single pitch in RoofPitch_degrees rather than
                        ' the face 1 or face 3 pitch fields.
                        bdf.RoofPitch_degrees = roofRafter.Pitch_degrees
                        bdf.Origin_mm = New Point3DF(CType(sourceGridLine.DistanceAlongBuilding_mm, Single), CType(System.Math.Min(roofRafter.StartCoordinates_mm.y, roofRafter.EndCoordinates_mm.y), Single), 0.0)
                        bdf.RoofType = BuildingDimensions.RoofTypes.MonoPitched
                        bdf.Width_mm = roofRafter.MaximumYCoordinate_mm - bdf.Origin_mm.Y
                        bdfArrayList.Add(bdf)
                        bdf = New BuildingDimensionsFrame

                    ' Flat-roof left rafter. It does the same sums as the left-hand pitched
                    ' case with the variable names swapped: the roof stack is still the roof
                    ' offset and the wall stack the face offset. Unlike that case, column and
                    ' section lookups here are not checked for Nothing.
                    Case Rafter.MemberTypes.FlatLHRafter

                        maxZCoord = roofRafter.MaximumZCoordinate_mm

                        outerWallColumnSectionDepthRC = allSections.UniversalSection(roofRafter.SectionName).SectionDepth_mm / 2

                        Dim roofSheetingDimension As Double = PurlinMaximumSheetingDimension_mm(roofRafter.MemberId)
                        If roofSheetingDimension = Double.MinValue Then
                            roofSheetingDimension = MaximumCladdingDimension_mm(roofRafter.MemberId)
                            If roofSheetingDimension = Double.MinValue Then
                                roofSheetingDimension = 0
                            End If
                            roofSheetingDimension += outerWallColumnSectionDepthRC
                        End If
                        importedRoofSheetingDimension_mm = roofSheetingDimension - outerWallColumnSectionDepthRC

                        Dim frameColumn As Column = _frameGeometry.ColumnList(roofRafter.StartCoordinates_mm.x, roofRafter.StartCoordinates_mm.y)
                        innerWallColumnSectionDepthRC = allSections.UniversalSection(frameColumn.SectionName).SectionDepth_mm / 2

                        Dim wallFace3SheetingDimension As Double = RailMaximumSheetingDimension_mm(frameColumn.MemberId)
                        If wallFace3SheetingDimension = Double.MinValue Then
                            wallFace3SheetingDimension =
                                destinationObject.BuildingDimensions.WallFace3SheetingDimension_mm +
                                innerWallColumnSectionDepthRC
                        End If
                        wallFace3SheetingDimensionRC = CSng(wallFace3SheetingDimension - innerWallColumnSectionDepthRC)

                        wallTopSideIntercept =
                            bdf.RoofCladdingThickness_mm +
                            importedRoofSheetingDimension_mm +
                            outerWallColumnSectionDepthRC

                        apexSideIntercept =
                            bdf.WallFace3CladdingThickness_mm +
                            wallFace3SheetingDimensionRC +
                            innerWallColumnSectionDepthRC


                        apexHt =
                            ApexHeightFromRafterSlopeTop_mm(
                                maxZCoord,
                                BuildingDimensions.RoofTypes.DuoPitched,
                                roofRafter.Pitch_degrees,
                                wallTopSideIntercept,
                                apexSideIntercept)

                        bdf.OuterWallColumnSectionName = frameColumn.SectionName
                        bdf.WallFace3SheetingDimension_mm = wallFace3SheetingDimension - innerWallColumnSectionDepthRC

                        If apexHt > bdf.ApexHeight_mm Then

                            bdf.ApexHeight_mm = apexHt
                            bdf.RoofRafterSectionName = roofRafter.SectionName
                            bdf.RoofSheetingDimension_mm = importedRoofSheetingDimension_mm
                            bdf.WallHeight_mm =
                                WallHeightFromColumnTop_mm(
                                    frameColumn.MaximumZCoordinate_mm,
                                    roofRafter.Pitch_degrees,
                                    wallTopSideIntercept,
                                    apexSideIntercept,
                                    outerWallColumnSectionDepthRC,
                                    innerWallColumnSectionDepthRC)
                            bdf.GableHeight_mm = bdf.WallHeight_mm

                        End If

                        ' Flat-roof rafters store their pitch in HippedRoofPitch_degrees, and
                        ' the span they close is typed Hipped.
                        bdf.HippedRoofPitch_degrees = roofRafter.Pitch_degrees
                        bdf.Origin_mm =
                            New Point3DF(CType(sourceGridLine.DistanceAlongBuilding_mm, Single),
                                         CType(System.Math.Min(roofRafter.StartCoordinates_mm.y,
                                                               roofRafter.EndCoordinates_mm.y), Single),
                                         0.0)

                    ' A central flat rafter adds nothing, so the span runs on to the flat
                    ' right-hand rafter.
                    Case Rafter.MemberTypes.FlatCentralRafter

                    ' Flat-roof right rafter. It mirrors the flat left case using face 1
                    ' values, then completes the span as Hipped.
                    Case Rafter.MemberTypes.FlatRHRafter

                        maxZCoord = roofRafter.MaximumZCoordinate_mm

                        outerWallColumnSectionDepthRC = allSections.UniversalSection(roofRafter.SectionName).SectionDepth_mm / 2

                        Dim roofSheetingDimension As Double = PurlinMaximumSheetingDimension_mm(roofRafter.MemberId)
                        If roofSheetingDimension = Double.MinValue Then
                            roofSheetingDimension = MaximumCladdingDimension_mm(roofRafter.MemberId)
                            If roofSheetingDimension = Double.MinValue Then
                                roofSheetingDimension = 0
                            End If
                            roofSheetingDimension += outerWallColumnSectionDepthRC
                        End If

                        importedRoofSheetingDimension_mm = roofSheetingDimension - outerWallColumnSectionDepthRC

                        Dim frameColumn As Column = _frameGeometry.ColumnList(roofRafter.StartCoordinates_mm.x, roofRafter.StartCoordinates_mm.y)
                        innerWallColumnSectionDepthRC = allSections.UniversalSection(frameColumn.SectionName).SectionDepth_mm / 2

                        Dim wallFace1SheetingDimension As Double = RailMaximumSheetingDimension_mm(frameColumn.MemberId)
                        If wallFace1SheetingDimension = Double.MinValue Then
                            wallFace1SheetingDimension =
                                destinationObject.BuildingDimensions.WallFace1SheetingDimension_mm +
                                innerWallColumnSectionDepthRC
                        End If
                        wallFace1SheetingDimensionRC = CSng(wallFace1SheetingDimension - innerWallColumnSectionDepthRC)

                        wallTopSideIntercept =
                            bdf.RoofCladdingThickness_mm +
                            importedRoofSheetingDimension_mm +
                            outerWallColumnSectionDepthRC

                        apexSideIntercept =
                            bdf.WallFace1CladdingThickness_mm +
                            wallFace1SheetingDimensionRC +
                            innerWallColumnSectionDepthRC

                        apexHt =
                            ApexHeightFromRafterSlopeTop_mm(
                                maxZCoord,
                                BuildingDimensions.RoofTypes.DuoPitched,
                                roofRafter.Pitch_degrees,
                                wallTopSideIntercept,
                                apexSideIntercept)

                        bdf.InnerWallColumnSectionName = frameColumn.SectionName
                        bdf.WallFace1SheetingDimension_mm = wallFace1SheetingDimension - innerWallColumnSectionDepthRC

                        If apexHt > bdf.ApexHeight_mm Then

                            bdf.ApexHeight_mm = apexHt
                            bdf.RoofRafterSectionName = roofRafter.SectionName
                            bdf.RoofSheetingDimension_mm = importedRoofSheetingDimension_mm
                            bdf.WallHeight_mm =
                                WallHeightFromColumnTop_mm(
                                    frameColumn.MaximumZCoordinate_mm,
                                    roofRafter.Pitch_degrees,
                                    wallTopSideIntercept,
                                    apexSideIntercept,
                                    outerWallColumnSectionDepthRC,
                                    innerWallColumnSectionDepthRC)
                            bdf.GableHeight_mm = bdf.WallHeight_mm

                        End If

                        bdf.HippedRoofPitch_degrees = roofRafter.Pitch_degrees
                        bdf.RoofType = BuildingDimensions.RoofTypes.Hipped
                        bdf.Width_mm = roofRafter.MaximumYCoordinate_mm - bdf.Origin_mm.Y
                        bdfArrayList.Add(bdf)
                        bdf = New BuildingDimensionsFrame

                    Case Rafter.MemberTypes.MansardLHRafter1

                    Case Rafter.MemberTypes.MansardLHRafter2

                    ' Only the first right-hand mansard rafter closes a span. The span is
                    ' stored as Mansard with no dimensions, and the other mansard rafter types
                    ' are ignored.
                    Case Rafter.MemberTypes.MansardRHRafter1
                        bdf.RoofType = BuildingDimensions.RoofTypes.Mansard
                        bdfArrayList.Add(bdf)
                        bdf = New BuildingDimensionsFrame

                    Case Rafter.MemberTypes.MansardRHRafter2

                End Select

            Next

            ' Each grid line's span list is stored, and the largest span count is kept for the
            ' regularity check.
            noOfFrames = Max(noOfFrames, bdfArrayList.Count)
            dimensionFrameArrayList.Add(bdfArrayList)
            bdfArrayList = New ArrayList

        Next

        ' Every grid line must produce the same number of spans. For example, two spans on one
        ' grid line and one on another abort the import before any building dimensions are
        ' written.
        For Each bdfArrayList In dimensionFrameArrayList
            If bdfArrayList.Count <> noOfFrames Then
                errorMessage = "Import Aborted: Irregular number of bays not currently supported!"
                GoTo errorExit
            End If
        Next

        ' The first span of the first grid line is the reference. An import with no grid lines
        ' or no completed spans fails here, because Item(0) throws on an empty list.
        bdfArrayList = dimensionFrameArrayList.Item(0)

        bdf = bdfArrayList.Item(0)

        Dim spanFrameWidth As Single = bdf.Width_mm

        ' Every span on every grid line must match the reference width exactly. For example,
        ' spans of 15000 and 12000 on one frame abort even if every grid line agrees.
        For i As Integer = 0 To noOfFrames - 1

            For Each bdfArrayList In dimensionFrameArrayList
                bdf = bdfArrayList.Item(i)
                If bdf.Width_mm <> spanFrameWidth Then
                    errorMessage = "Import Aborted: Irregular frame sizes not currently supported!"
                    GoTo errorExit
                End If
                bdf = Nothing
            Next

        Next

        ' Nothing on Single and enum variables means 0 and the enum's zero value. These values
        ' are not reset between span indexes, so a span inherits any pitch field that its own
        ' type does not set.
        Dim face1RoofPitch_degrees As Single = Nothing
        Dim face3RoofPitch_degrees As Single = Nothing
        Dim roofPitch_degrees As Single = Nothing
        Dim importedRoofType As BuildingDimensions.RoofTypes = Nothing
        Dim hippedRoofPitch_degrees As Single = Nothing

        ' For each span index, a roof type is picked from the grid lines. The last grid line
        ' examined wins, except that a Hipped span stops the scan at once.
        For i As Integer = 0 To noOfFrames - 1

            For Each bdfArrayList In dimensionFrameArrayList
                bdf = bdfArrayList.Item(i)

                Select Case bdf.RoofType
                    Case BuildingDimensions.RoofTypes.DuoPitched

                        ' A pitched span with both pitches from 0 to 5 degrees inclusive is
                        ' treated as Flat, using the face 3 pitch as the single roof pitch.
                        ' For example, 3° and 4° give Flat at 3°, and 3° and 10° stay Pitched.
                        If bdf.Face3RoofPitch_degrees >= 0 AndAlso _
                            bdf.Face3RoofPitch_degrees <= 5 AndAlso _
                            bdf.Face1RoofPitch_degrees >= 0 AndAlso _
                            bdf.Face1RoofPitch_degrees <= 5 Then
                            importedRoofType = BuildingDimensions.RoofTypes.FlatWithSharpEaves
                            roofPitch_degrees = bdf.Face3RoofPitch_degrees
                        Else
                            importedRoofType = BuildingDimensions.RoofTypes.DuoPitched
                            face3RoofPitch_degrees = bdf.Face3RoofPitch_degrees
                            face1RoofPitch_degrees = bdf.Face1RoofPitch_degrees
                        End If

                    Case BuildingDimensions.RoofTypes.Hipped
                        importedRoofType = BuildingDimensions.RoofTypes.Hipped
                        hippedRoofPitch_degrees = bdf.HippedRoofPitch_degrees

                    Case BuildingDimensions.RoofTypes.MonoPitched
                        importedRoofType = BuildingDimensions.RoofTypes.MonoPitched
                        roofPitch_degrees = bdf.RoofPitch_degrees

                    Case BuildingDimensions.RoofTypes.Mansard
                        importedRoofType = BuildingDimensions.RoofTypes.Mansard

                End Select

                If bdf.RoofType = BuildingDimensions.RoofTypes.Hipped Then
                    Exit For
                End If

            Next

            ' The chosen type and all five pitch values are written onto this span index on
            ' every grid line, so matching spans agree before the checks below.
            For Each bdfArrayList In dimensionFrameArrayList

                bdf = bdfArrayList.Item(i)

                bdf.RoofType = importedRoofType
                bdf.RoofPitch_degrees = roofPitch_degrees

                bdf.Face1RoofPitch_degrees = face1RoofPitch_degrees
                bdf.Face3RoofPitch_degrees = face3RoofPitch_degrees
                bdf.HippedRoofPitch_degrees = hippedRoofPitch_degrees

            Next

        Next

        ' Mansard and Hipped imports return their message here. At that point only the header
        ' fields have been written to the project.
        If importedRoofType = BuildingDimensions.RoofTypes.Mansard Then
            Return "Import Aborted: Mansard roof types not currently supported!"
        End If

        If importedRoofType = BuildingDimensions.RoofTypes.Hipped Then
            Return "Import Aborted: Hipped roof types not fully tested!"
        End If

        If importedRoofType = BuildingDimensions.RoofTypes.MonoPitched Then
        End If

        ' All spans of the first grid line must share the type chosen for the last span index.
        ' For example, a pitched span beside a monopitch span aborts.
        For Each bdf In CType(dimensionFrameArrayList.Item(0), ArrayList)
            If bdf.RoofType <> importedRoofType Then
                errorMessage = "Import Aborted: Multiple roof types not currently supported!"
                GoTo errorExit
            End If
        Next

        Dim roofTransitionHeights As New ArrayList
        ' Hipped only: the distinct start Y values of jack rafters lying wholly within each
        ' span's X range are collected as the roof transition heights, in the order they are
        ' found.
        If importedRoofType = BuildingDimensions.RoofTypes.Hipped Then
            For Each bdfArrayList In dimensionFrameArrayList
                bdf = bdfArrayList.Item(0)
                For Each sourceJackRafter As JackRafter In _frameGeometry.JackRafterList
                    With sourceJackRafter
                        If .MinimumXCoordinate_mm >= bdf.Origin_mm.X AndAlso _
                           .MaximumXCoordinate_mm <= bdf.Origin_mm.X + bdf.Width_mm Then
                            'Use Jack Rafters as they always start on a RoofEaves and end on the ridgeline
                            Dim roofTransitionHeight As Single = .StartCoordinates_mm.y
                            ' Contains compares the boxed values, so the same height from
                            ' several jack rafters is kept once.
                            If Not roofTransitionHeights.Contains(roofTransitionHeight) Then
                                roofTransitionHeights.Add(roofTransitionHeight)
                            End If
                        End If
                    End With
                Next
            Next
        End If

        ' The distance of the last grid line is used as the building length before the
        ' end-wall build-ups are added.
        Dim spanStartX As Single = _frameGeometry.GridLineList(_frameGeometry.GridLineList.Count - 1).DistanceAlongBuilding_mm
        bdfArrayList = dimensionFrameArrayList.Item(0)

        bdf = bdfArrayList.Item(bdfArrayList.Count - 1)

        ' The far-side Y of the first grid line's last span is used as the building width
        ' before the side-wall build-ups are added.
        Dim spanFrameStartY As Single = bdf.Origin_mm.Y + bdf.Width_mm
        Dim length1And3 As Single
        Dim length2And4 As Single
        Dim importedRoofRafterSectionName As String = ""
        Dim apexHeight As Single = Nothing
        Dim wallHeight_mm As Single
        Dim gableHeight_mm As Single
        Dim outerWallColumnSectionName As String
        Dim innerWallColumnSectionName As String
        Dim wallFace1SheetingDimension_mm As Single
        Dim wallFace2SheetingDimension_mm As Single
        Dim wallFace3SheetingDimension_mm As Single
        Dim wallFace4SheetingDimension_mm As Single
        ' Only the first span of each grid line is compared. The grid line whose first span
        ' has the highest apex supplies every value below, and the strict comparison lets the
        ' first of equal heights win.
        For Each bdfArrayList In dimensionFrameArrayList

            bdf = bdfArrayList.Item(0)

            With bdf
                'Assuming the tallest frame is at one end or the other of the building
                If .ApexHeight_mm > apexHeight Then

                    importedRoofType = .RoofType

                    apexHeight = .ApexHeight_mm
                    importedRoofRafterSectionName = .RoofRafterSectionName
                    importedRoofSheetingDimension_mm = .RoofSheetingDimension_mm
                    wallHeight_mm = .WallHeight_mm
                    gableHeight_mm = .GableHeight_mm
                    outerWallColumnSectionName = .OuterWallColumnSectionName
                    innerWallColumnSectionName = .InnerWallColumnSectionName

                    ' Face 1 values are set by right-hand rafters, so they come from the last
                    ' span. The other faces come from the first span.
                    Dim bdf2 As BuildingDimensionsFrame = bdfArrayList.Item(noOfFrames - 1)

                    wallFace1SheetingDimension_mm = bdf2.WallFace1SheetingDimension_mm
                    wallFace2SheetingDimension_mm = .WallFace2SheetingDimension_mm
                    wallFace3SheetingDimension_mm = .WallFace3SheetingDimension_mm
                    wallFace4SheetingDimension_mm = .WallFace4SheetingDimension_mm

                    ' Half the outer column depth is used for both ends of both lengths.
                    Dim outerColumnSectionDepthRC As Single = allSections.UniversalSection(.OuterWallColumnSectionName).SectionDepth_mm / 2

                    ' Length along the building, faces 1 and 3: the last grid line distance
                    ' plus the face 2 and face 4 build-ups. For example, 30000 + (200 + 150 +
                    ' 50) × 2 = 30800.
                    length1And3 =
                        spanStartX +
                        (outerColumnSectionDepthRC +
                        wallFace2SheetingDimension_mm +
                        .WallFace2CladdingThickness_mm) +
                        (outerColumnSectionDepthRC +
                        wallFace4SheetingDimension_mm +
                        .WallFace4CladdingThickness_mm)

                    ' Length across the building, faces 2 and 4: the far-side Y plus the face
                    ' 1 and face 3 build-ups, each made of half the column depth, the sheeting
                    ' dimension and the cladding thickness.
                    length2And4 =
                        spanFrameStartY +
                        (outerColumnSectionDepthRC +
                        wallFace1SheetingDimension_mm +
                        .WallFace1CladdingThickness_mm) +
                        (outerColumnSectionDepthRC +
                        wallFace3SheetingDimension_mm +
                        .WallFace3CladdingThickness_mm)

                End If
            End With

        Next

        ' Frames are updated after the dimensions are set. The along-building bay count is set
        ' and its bays rebuilt before any bay is indexed below.
        With destinationObject.BuildingDimensions
            .RoofType = importedRoofType
            .LengthOfFaces1And3_mm = length1And3
            .LengthOfFaces2And4_mm = length2And4
            .ApexHeight_mm = apexHeight
            .NumberOfFrames = noOfFrames

            .RoofPitch_degrees = roofPitch_degrees

            .Face1RoofPitch_degrees = face1RoofPitch_degrees
            .Face3RoofPitch_degrees = face3RoofPitch_degrees
            .HippedRoofPitch_degrees = hippedRoofPitch_degrees

            .RoofSheetingDimension_mm = importedRoofSheetingDimension_mm

            .RoofRafterSectionName = importedRoofRafterSectionName

            .WallHeight_mm = wallHeight_mm
            .GableHeight_mm = gableHeight_mm

            .OuterWallColumnSectionName = outerWallColumnSectionName
            .InnerWallColumnSectionName = innerWallColumnSectionName

            .WallFace1SheetingDimension_mm = wallFace1SheetingDimension_mm
            .WallFace2SheetingDimension_mm = wallFace2SheetingDimension_mm
            .WallFace3SheetingDimension_mm = wallFace3SheetingDimension_mm
            .WallFace4SheetingDimension_mm = wallFace4SheetingDimension_mm

            .UpdateFrames()
            ' Bays along the building number one fewer than the grid lines, and each bay is
            ' the gap between neighbouring grid lines. For example, grid lines at 0, 6000 and
            ' 13500 give bays of 6000 and 7500.
            .BuildingBays.NumberOfBaysAlongTheBuilding = _frameGeometry.GridLineList.Count - 1
            .BuildingBays.UpdateBaysAlongTheBuilding()
            Dim distance As Single = _frameGeometry.GridLineList(0).DistanceAlongBuilding_mm

            For i As Integer = 1 To _frameGeometry.GridLineList.Count - 1
                Dim frameGridLine As GridLine = _frameGeometry.GridLineList(i)
                .BuildingBays.AlongTheBuildingBays(i - 1).BaySize_mm = frameGridLine.DistanceAlongBuilding_mm - distance
                distance = frameGridLine.DistanceAlongBuilding_mm
            Next

            ' Hipped only: there is one more across-bay than transition heights. Each sized
            ' bay runs from the previous height, or from 0 for the first, to its own height,
            ' and the last bay is not sized here.
            If importedRoofType = BuildingDimensions.RoofTypes.Hipped Then
                .BuildingBays.NumberOfBaysAcrossTheBuilding = roofTransitionHeights.Count + 1
                .BuildingBays.UpdateBaysAcrossTheBuilding()

                distance = 0
                For i As Integer = 0 To roofTransitionHeights.Count - 1
                    .BuildingBays.AcrossTheBuildingBays(i).BaySize_mm = CType(roofTransitionHeights.Item(i), Single) - distance
                    distance = CType(roofTransitionHeights.Item(i), Single)
                Next i
            End If

            ' Called after all bay sizes are set so the duplicated bays and their supports use
            ' the imported sizes.
            .UpdateAndDuplicateGeneralBays()
            .UpdateBaySupports()
        End With

        ' Load values are copied unchanged, with the file's imposed load going into the
        ' superimposed load.
        With destinationObject.GeneralLoads
            .UnfactoredDeadLoad_kNm2 = General.BuildingLoads.DeadLoad_kNm2
            .UnfactoredServiceLoad_kNm2 = General.BuildingLoads.ServiceLoad_kNm2
            .UnfactoredSuperimposedLoad_kNm2 = General.BuildingLoads.ImposedLoad_kNm2
        End With

        ' Site, wind and snow values are copied unchanged from the General section.
        With destinationObject.Site
            .Postcode = General.SiteDetails.PostCode
            .GridReference = General.SiteDetails.OrdnanceSurveyReference
            .Location = General.SiteDetails.Location
            .SiteAltitude_m = General.SiteDetails.Altitude_m
            .BasicWindSpeed_Vb_ms = General.BasicWindData.BasicWindSpeedVb_ms
            .BasicSnowLoad_Sb_kNm2 = General.BasicSnowData.BasicSnowLoad_kNm2
        End With

        'This section imports the RoofRestraintSystem
        '********************************************************************************
        Dim roofPurlinDistanceFromRafterTopFlange_mm As Double = (allSections.UniversalSection(importedRoofRafterSectionName).SectionDepth_mm / 2)

        ' Largest purlin sheeting dimension in the file. Without purlins, the largest rafter
        ' restraint cladding dimension is used, or else the project's roof sheeting. Half the
        ' roof rafter depth is then added so the value is measured the same way as purlin
        ' sheeting dimensions. Every purlin and restraint position is shifted by this value.
        Dim maxCladdingDimension_mm As Double = PurlinMaximumSheetingDimension_mm()

        If maxCladdingDimension_mm = Double.MinValue Then
            maxCladdingDimension_mm = MaximumCladdingDimension_mm()
            If maxCladdingDimension_mm = Double.MinValue Then
                maxCladdingDimension_mm = destinationObject.BuildingDimensions.RoofSheetingDimension_mm
            End If
            maxCladdingDimension_mm += roofPurlinDistanceFromRafterTopFlange_mm
        End If

        ' With neither restraints nor purlins, no purlins are built and the import succeeds
        ' with an empty message.
        If _restraintList.Count > 0 OrElse _purlinList.Count > 0 Then

            Dim importedPurlinSystemType As BayPurlin.SystemTypes
            Dim importedPurlinOverrideLayout As Boolean
            Dim importedPurlinPositionFrom As BayPurlin.DistanceFromTypes
            Dim importedPurlinDLim As Integer
            Dim importedPurlinSLim As Integer
            Dim importedPurlinOverrideSectionSelection As Boolean
            Dim importedPurlinRestrictSectionSelection As Boolean
            Dim importedPurlinRestrictMaximumSectionDepth As Integer
            Dim useRestrictMaximumSectionDepth As Boolean

            If _purlinList.Count > 0 Then

                ' The purlin system type starts as Cassette. A member list with more than one
                ' sleeve makes it Overlap, and any purlin with more than one support member
                ' makes it Continuous and ends the scan. So Continuous always beats Overlap.
                importedPurlinSystemType = BayPurlin.SystemTypes.SingleSpanLengths
                For Each mPurlinList As MemberPurlinList In _purlinList
                    If mPurlinList.Sleeves.Count > 1 Then
                        importedPurlinSystemType = BayPurlin.SystemTypes.SingleSpanSleeved
                    End If
                    For Each sourcePurlin As Purlin In mPurlinList.Purlins
                        If sourcePurlin.SupportMembers.Count > 1 Then
                            importedPurlinSystemType = BayPurlin.SystemTypes.DoubleSpanSleeved
                            Exit For
                        End If
                    Next
                    If importedPurlinSystemType = BayPurlin.SystemTypes.DoubleSpanSleeved Then
                        Exit For
                    End If
                Next

                ' When the file holds purlins, their layout and sections are kept by default
                ' and no maximum section depth is imposed.
                useRestrictMaximumSectionDepth = False
                importedPurlinOverrideLayout = False
                importedPurlinOverrideSectionSelection = False

            Else

                ' With restraints only, the defaults are a continuous system with an
                ' overridden layout, overridden section selection and a restricted section
                ' depth.
                importedPurlinSystemType = BayPurlin.SystemTypes.DoubleSpanSleeved
                useRestrictMaximumSectionDepth = True
                importedPurlinOverrideLayout = True
                importedPurlinOverrideSectionSelection = True

            End If

            importedPurlinPositionFrom = BayPurlin.DistanceFromTypes.SupportStartOnSlope

            ' Deflection limits come from application settings, defaulting to "180" and "150".
            ' CInt throws if a stored setting is not numeric.
            importedPurlinDLim = CInt(ApplicationSettings.SharedInstance("DeflectionLimit_Downward", "180").Value)
            importedPurlinSLim = CInt(ApplicationSettings.SharedInstance("DeflectionLimit_Upward", "150").Value)

            importedPurlinRestrictSectionSelection = True

            ' A P3xx span check: every along-bay, and for hipped roofs every across-bay, must
            ' be at least the configured minimum span, which defaults to "6100".
            Dim allBaysP3xxMinimumSpanOK As Boolean = True
            Dim minp3xxSpan As Single = CSng(ApplicationSettings.SharedInstance("MinimumSpanForP3xxSections_mm", "6100").Value)

            For Each alongBay As Bay In destinationObject.BuildingDimensions.BuildingBays.AlongTheBuildingBays

                If alongBay.BaySize_mm < minp3xxSpan Then
                    allBaysP3xxMinimumSpanOK = False
                    Exit For
                End If

            Next

            If allBaysP3xxMinimumSpanOK AndAlso importedRoofType = BuildingDimensions.RoofTypes.Hipped Then

                For Each acrossBay As Bay In destinationObject.BuildingDimensions.BuildingBays.AcrossTheBuildingBays

                    If acrossBay.BaySize_mm < minp3xxSpan Then
                        allBaysP3xxMinimumSpanOK = False
                        Exit For
                    End If

                Next

            End If

            ' Picks the deepest multibeam section shallower than the imported roof sheeting
            ' dimension. Sections 300 deep or more count only when every bay passes the span
            ' check. For example, with depths 200, 240 and 300, sheeting of 280 and a short
            ' bay, 240 is chosen.
            Dim minimumSectionDepth As Integer = Integer.MinValue

            For Each mb As MultibeamSection In allSections.MultibeamSectionsSortedByWeight

                With mb
                    Dim mbSectionDepth As Integer = .SectionDepth_mm
                    If allBaysP3xxMinimumSpanOK OrElse mbSectionDepth < 300 Then
                        If mbSectionDepth < importedRoofSheetingDimension_mm AndAlso mbSectionDepth > minimumSectionDepth Then
                            minimumSectionDepth = mbSectionDepth
                        End If
                    End If
                End With

            Next

            ' Used when no catalogue section qualifies, so the event always receives a depth.
            If minimumSectionDepth = Integer.MinValue Then minimumSectionDepth = 235

            ' The event arguments carry the defaults worked out above, and the handler may
            ' replace any of them.
            Dim e As New RequestingImportedPurlinSettingsEventArgs(importedPurlinSystemType, _
                                                                   importedPurlinOverrideLayout, _
                                                                   importedPurlinPositionFrom, _
                                                                   importedPurlinDLim, _
                                                                   importedPurlinSLim, _
                                                                   importedPurlinOverrideSectionSelection, _
                                                                   importedPurlinRestrictSectionSelection, _
                                                                   minimumSectionDepth, _
                                                                   allBaysP3xxMinimumSpanOK, _
                                                                   useRestrictMaximumSectionDepth)

            'Request PurlinOptions from the calling function
            OnRequestingImportedPurlinSettings(e)

            'If the calling function handles the event then implement the purlinOptions returned
            If e.Handled Then
                ' The handler's values replace the defaults. The maximum section depth
                ' restriction comes only from the handler, so it stays 0 unless set there.
                importedPurlinSystemType = e.ImportedPurlinsSystemType
                importedPurlinOverrideLayout = e.OverrideImportedPurlinLayout
                importedPurlinPositionFrom = e.ImportedPurlinsPositionFrom
                importedPurlinDLim = e.ImportedPurlinsDeflectionLimit_Downward
                importedPurlinSLim = e.ImportedPurlinsDeflectionLimit_Upward
                importedPurlinOverrideSectionSelection = e.OverrideImportedPurlinSections
                importedPurlinRestrictSectionSelection = e.RestrictSectionSelection
                importedPurlinRestrictMaximumSectionDepth = e.RestrictToSectionDepth

                ' The project's frames are built by UpdateFrames above. Each frame gets its
                ' own position lists and its own purlinsCreated flag.
                For Each dimensionsFrame As BuildingDimensionsFrame In destinationObject.BuildingDimensions.BuildingDimensionsFrames

                    Dim bl As BuildingBays = dimensionsFrame.BuildingBays

                    Dim purlinsCreated As Boolean = False

                    ' Three parallel lists, kept at the same index: the rafter-derived Y
                    ' positions, their stay flags and their bay positions. They are only
                    ' filled when the layout is overridden.
                    Dim gridLineMembers As New ArrayList
                    Dim rafterStartOrEndYPositions As New ArrayList
                    Dim rafterPositions As New ArrayList

                    ' Parallel lists for restraint-derived Y positions, their stay flags and
                    ' their bay positions. They are used only if no purlins get created in
                    ' this frame.
                    Dim eavesBeamStartOrEndYPositions As New ArrayList
                    Dim eavesBeamPositions As New ArrayList
                    Dim eavesBeamBayPositions As New ArrayList

                    For Each alongBay As Bay In bl.AlongTheBuildingBays

                        For Each roofRafter As Rafter In _frameGeometry.RafterList

                            ' A rafter belongs to the bay when its start X is within 2 mm of
                            ' the bay origin X and both end Y values lie within 1 mm of the
                            ' range from the bay origin Y to the frame's far side.
                            If Abs(roofRafter.StartCoordinates_mm.x - alongBay.BayOrigin_mm.X) < 2 AndAlso roofRafter.StartCoordinates_mm.y >= alongBay.BayOrigin_mm.Y - 1 AndAlso _
                            roofRafter.StartCoordinates_mm.y <= dimensionsFrame.Origin_mm.Y + dimensionsFrame.Width_mm + 1 AndAlso roofRafter.EndCoordinates_mm.y >= alongBay.BayOrigin_mm.Y - 1 AndAlso _
                            roofRafter.EndCoordinates_mm.y <= dimensionsFrame.Origin_mm.Y + dimensionsFrame.Width_mm + 1 Then

                                For Each mPurlinList As MemberPurlinList In _purlinList
                                    For Each sourcePurlin As Purlin In mPurlinList.Purlins

                                        ' A purlin is taken only when this rafter is the
                                        ' first-position support and the purlin starts on it,
                                        ' or the last-position support and the purlin ends on
                                        ' it. Support members are compared by reference, not
                                        ' by id.
                                        If roofRafter.BayPosition <> BayPurlin.BayPositions.LeftHand OrElse sourcePurlin.PurlinStartSupportMember IsNot roofRafter Then
                                            If roofRafter.BayPosition <> BayPurlin.BayPositions.RightHand OrElse sourcePurlin.PurlinEndSupportMember IsNot roofRafter Then
                                                Continue For
                                            End If
                                        End If

                                        ' With an overridden layout, only the purlin's
                                        ' adjusted Y position and stay flag are collected, and
                                        ' runs are built from them after the bay loop.
                                        If importedPurlinOverrideLayout Then

                                            Dim purlinStay As Boolean = (sourcePurlin.StayMembers.Count > 0)

                                            ' The offset is sin(rafter slope in the YZ plane)
                                            ' times the sheeting dimension. The purlin's own
                                            ' offset is added, then the offset for the maximum
                                            ' cladding is removed, with the signs reversed for
                                            ' the last position. For example, at 10° with
                                            ' sheeting 280 against a maximum of 300, a
                                            ' first-position purlin moves by 48.6 − 52.1 = −3.5
                                            ' mm.
                                            Dim firstline As New Line3DR(roofRafter.StartCoordinates_mm.ToPoint3DR(),
                                                                         roofRafter.EndCoordinates_mm.ToPoint3DR())
                                            Dim firstlineSlope_radians As Double = firstline.AbsYZSlope_radiansR()
                                            Dim firstOffset As Double = SheetingDimensionOffsetLength_mm(firstlineSlope_radians, sourcePurlin.SheetingDimension_mm)
                                            Dim purlinPositionYFrom As Double

                                            If roofRafter.BayPosition = BayPurlin.BayPositions.LeftHand Then
                                                purlinPositionYFrom = sourcePurlin.StartCoordinates_mm.y + firstOffset
                                            Else
                                                purlinPositionYFrom = sourcePurlin.StartCoordinates_mm.y - firstOffset
                                            End If

                                            firstOffset = SheetingDimensionOffsetLength_mm(firstlineSlope_radians, maxCladdingDimension_mm)

                                            If roofRafter.BayPosition = BayPurlin.BayPositions.LeftHand Then
                                                purlinPositionYFrom -= firstOffset
                                            Else
                                                purlinPositionYFrom += firstOffset
                                            End If

                                            ' Rounding to three decimals through a string lets
                                            ' nearly equal positions match in Contains.
                                            ' Formatting and CDbl both use the current culture,
                                            ' so the round trip agrees.
                                            purlinPositionYFrom = CDbl(String.Format("{0:0.000}", purlinPositionYFrom))

                                            ' The first purlin at a position records it. Later
                                            ' purlins at the same position can only turn its
                                            ' stay flag on, never off.
                                            If Not rafterStartOrEndYPositions.Contains(purlinPositionYFrom) Then
                                                rafterStartOrEndYPositions.Add(purlinPositionYFrom)
                                                rafterPositions.Add(purlinStay)
                                                gridLineMembers.Add(roofRafter.BayPosition)
                                            ElseIf purlinStay Then
                                                rafterPositions(rafterStartOrEndYPositions.IndexOf(purlinPositionYFrom)) = purlinStay
                                            End If

                                        Else

                                            ' Without an overridden layout, each matching source
                                            ' purlin becomes a bay purlin carrying the imported
                                            ' options. Its span type follows its support member
                                            ' count.
                                            Dim purlinStay As Boolean = (sourcePurlin.StayMembers.Count > 0)

                                            Dim _bayPurlin As New BayPurlin()

                                            With _bayPurlin
                                                .MemberID = sourcePurlin.MemberId
                                                .SystemType = importedPurlinSystemType
                                                If sourcePurlin.SupportMembers.Count > 1 Then
                                                    .SpanType = BayPurlin.SpanTypes.DoubleSpan
                                                Else
                                                    .SpanType = BayPurlin.SpanTypes.SingleSpan
                                                End If
                                                .InitialSpanType = .SpanType
                                                .BayPosition = roofRafter.BayPosition
                                                .DistanceFromType = importedPurlinPositionFrom
                                                .RestrictSectionSelection = importedPurlinRestrictSectionSelection
                                                .DeflectionLimit_Downward = importedPurlinDLim
                                                .DeflectionLimit_Upward = importedPurlinSLim
                                                .RafterStay = purlinStay
                                            End With

                                            ' The bay purlin is added before it is positioned,
                                            ' and removed again below if PositionFromY rejects
                                            ' the position.
                                            alongBay.BayPurlins.Add(_bayPurlin)

                                            With _bayPurlin

                                                Dim firstline As New Line3DR(roofRafter.StartCoordinates_mm.ToPoint3DR(),
                                                                             roofRafter.EndCoordinates_mm.ToPoint3DR())
                                                Dim firstlineSlope_radians As Double = firstline.AbsYZSlope_radiansR()
                                                Dim firstOffset As Double = SheetingDimensionOffsetLength_mm(firstlineSlope_radians, sourcePurlin.SheetingDimension_mm)
                                                Dim purlinPositionYFrom As Double

                                                If roofRafter.BayPosition = BayPurlin.BayPositions.LeftHand Then
                                                    purlinPositionYFrom = sourcePurlin.StartCoordinates_mm.y + firstOffset
                                                Else
                                                    purlinPositionYFrom = sourcePurlin.StartCoordinates_mm.y - firstOffset
                                                End If

                                                firstOffset = SheetingDimensionOffsetLength_mm(firstlineSlope_radians, maxCladdingDimension_mm)

                                                If roofRafter.BayPosition = BayPurlin.BayPositions.LeftHand Then
                                                    purlinPositionYFrom -= firstOffset
                                                Else
                                                    purlinPositionYFrom += firstOffset
                                                End If

                                                ' Same offset sum as in the overridden-layout
                                                ' branch, without the rounding.
                                                .DistanceFromValid = .PositionFromY(purlinPositionYFrom)

                                                If .DistanceFromValid Then
                                                    ' The source section name is mapped with
                                                    ' Mark4Reference, and the section is set only when
                                                    ' the catalogue holds that reference.
                                                    Dim sectionReference As String = allSections.MultibeamSections.Mark4Reference(sourcePurlin.SectionSize.SectionName, True)
                                                    Dim mb As MultibeamSection = allSections.MultibeamSections(sectionReference)
                                                    If mb IsNot Nothing Then
                                                        .SetSectionName(sectionReference)
                                                    End If
                                                    ' The depth restriction is the handler's depth when
                                                    ' section selection is overridden. Otherwise it is
                                                    ' the catalogue depth, or, when the reference is not
                                                    ' catalogued, the three characters after the first
                                                    ' character of the reference. Substring throws if
                                                    ' the reference is shorter than four characters.
                                                    If importedPurlinOverrideSectionSelection Then
                                                        .RestrictToSectionDepth = importedPurlinRestrictMaximumSectionDepth
                                                    Else
                                                        If mb Is Nothing Then
                                                            .RestrictToSectionDepth = sectionReference.Substring(1, 3)
                                                        Else
                                                            .RestrictToSectionDepth = mb.SectionDepth_mm
                                                        End If
                                                    End If
                                                    ' Only set on this non-override path. With an
                                                    ' overridden layout the flag stays False, so
                                                    ' restraint positions also become runs below.
                                                    purlinsCreated = True
                                                Else
                                                    alongBay.BayPurlins.Remove(_bayPurlin)
                                                End If
                                            End With
                                        End If

                                    Next
                                Next

                                ' Restraints whose start support member resolves to this exact
                                ' rafter object are used. Torsional restraints count as stays.
                                For Each rList As MemberRestraintList In _restraintList
                                    For Each sourceRestraint As Restraint In rList.Restraints

                                        If _frameGeometry.RafterList(sourceRestraint.StartSupportMemberId) Is roofRafter Then

                                            Dim railStay As Boolean = sourceRestraint.RestraintType = Restraint.RestraintTypes.Torsional

                                            Dim firstline As New Line3DR(roofRafter.StartCoordinates_mm.ToPoint3DR(), _
                                                                         roofRafter.EndCoordinates_mm.ToPoint3DR())
                                            Dim firstlineSlope_radians As Double = firstline.AbsYZSlope_radiansR()
                                            Dim firstOffset As Double = SheetingDimensionOffsetLength_mm(firstlineSlope_radians, maxCladdingDimension_mm)
                                            Dim railXFrom As Double
                                            Dim railXFromYHeight As Double
                                            Dim railPositionYFrom As Double

                                            ' The plan distance along Y is cos(slope) times the
                                            ' distance along the member. The maximum cladding
                                            ' offset is then taken off, measured from the rafter
                                            ' start toward its end. For example, 2000 mm at 10°
                                            ' is 1969.6, minus 52.1 gives 1917.5 from a start at
                                            ' Y 0.
                                            railXFrom = Cos(firstlineSlope_radians) * sourceRestraint.DistanceAlongMember_mm
                                            railXFromYHeight = railXFrom

                                            If firstline.StartPoint.Y > firstline.EndPoint.Y Then
                                                railPositionYFrom = firstline.StartPoint.Y - (railXFromYHeight - firstOffset)
                                            Else
                                                railPositionYFrom = firstline.StartPoint.Y + (railXFromYHeight - firstOffset)
                                            End If

                                            railPositionYFrom = CDbl(String.Format("{0:0.000}", railPositionYFrom))

                                            ' Same dedupe rule as for purlins: a repeated
                                            ' position only upgrades its stay flag.
                                            If Not eavesBeamStartOrEndYPositions.Contains(railPositionYFrom) Then
                                                eavesBeamStartOrEndYPositions.Add(railPositionYFrom)
                                                eavesBeamPositions.Add(railStay)
                                                eavesBeamBayPositions.Add(roofRafter.BayPosition)
                                            ElseIf railStay Then
                                                eavesBeamPositions(eavesBeamStartOrEndYPositions.IndexOf(railPositionYFrom)) = railStay
                                            End If

                                        End If

                                    Next
                                Next
                            End If

                        Next

                        ' Hip rakers are matched to the bay with the same 2 mm and 1 mm
                        ' tolerances as rafters, using their along-building bay position.
                        For Each sourceHipRaker As HipRaker In _frameGeometry.HipRakerList

                            If Abs(sourceHipRaker.StartCoordinates_mm.x - alongBay.BayOrigin_mm.X) < 2 AndAlso _
                               sourceHipRaker.StartCoordinates_mm.y >= alongBay.BayOrigin_mm.Y - 1 AndAlso _
                               sourceHipRaker.StartCoordinates_mm.y <= dimensionsFrame.Origin_mm.Y + dimensionsFrame.Width_mm + 1 AndAlso _
                               sourceHipRaker.EndCoordinates_mm.y >= alongBay.BayOrigin_mm.Y - 1 AndAlso _
                               sourceHipRaker.EndCoordinates_mm.y <= dimensionsFrame.Origin_mm.Y + dimensionsFrame.Width_mm + 1 Then

                                For Each mPurlinList As MemberPurlinList In _purlinList
                                    For Each sourcePurlin As Purlin In mPurlinList.Purlins

                                        ' Only purlins with exactly equal start and end Y run
                                        ' along the building and can sit on a hip raker here.
                                        If sourcePurlin.StartCoordinates_mm.y = sourcePurlin.EndCoordinates_mm.y Then

                                            If sourceHipRaker.BayPositionAlong <> BayPurlin.BayPositions.LeftHand OrElse sourcePurlin.PurlinStartSupportMember IsNot sourceHipRaker Then
                                                If sourceHipRaker.BayPositionAlong <> BayPurlin.BayPositions.RightHand OrElse sourcePurlin.PurlinEndSupportMember IsNot sourceHipRaker Then
                                                    Continue For
                                                End If
                                            End If

                                            Dim purlinStay As Boolean = (sourcePurlin.StayMembers.Count > 0)

                                            Dim _bayPurlin As New BayPurlin()

                                            With _bayPurlin
                                                .MemberID = sourcePurlin.MemberId
                                                .SystemType = importedPurlinSystemType
                                                If sourcePurlin.SupportMembers.Count > 1 Then
                                                    .SpanType = BayPurlin.SpanTypes.DoubleSpan
                                                Else
                                                    .SpanType = BayPurlin.SpanTypes.SingleSpan
                                                End If
                                                .InitialSpanType = .SpanType
                                                .BayPosition = sourceHipRaker.BayPositionAlong
                                                .DistanceFromType = importedPurlinPositionFrom
                                                .RestrictSectionSelection = importedPurlinRestrictSectionSelection
                                                .DeflectionLimit_Downward = importedPurlinDLim
                                                .DeflectionLimit_Upward = importedPurlinSLim
                                                .RafterStay = purlinStay
                                            End With

                                            alongBay.BayPurlins.Add(_bayPurlin)

                                            With _bayPurlin

                                                Dim raker As New Line3DR(sourceHipRaker.StartCoordinates_mm.ToPoint3DR(), _
                                                                         sourceHipRaker.EndCoordinates_mm.ToPoint3DR())
                                                Dim rakerSlope_radians As Double = raker.AbsYZSlope_radiansR()
                                                ' The same offset sum as for rafters. The result is
                                                ' a Y position passed to PositionFromY, even though
                                                ' the variable name says X.
                                                Dim lineOffset As Double = SheetingDimensionOffsetLength_mm(rakerSlope_radians, sourcePurlin.SheetingDimension_mm)
                                                Dim purlinPositionXFrom As Double

                                                If sourceHipRaker.BayPositionAlong = BayPurlin.BayPositions.LeftHand Then
                                                    purlinPositionXFrom = sourcePurlin.StartCoordinates_mm.y + lineOffset
                                                Else
                                                    purlinPositionXFrom = sourcePurlin.StartCoordinates_mm.y - lineOffset
                                                End If

                                                lineOffset = SheetingDimensionOffsetLength_mm(rakerSlope_radians, maxCladdingDimension_mm)

                                                If sourceHipRaker.BayPositionAlong = BayPurlin.BayPositions.LeftHand Then
                                                    purlinPositionXFrom -= lineOffset
                                                Else
                                                    purlinPositionXFrom += lineOffset
                                                End If

                                                .DistanceFromValid = .PositionFromY(purlinPositionXFrom)

                                                If .DistanceFromValid Then
                                                    Dim sectionReference As String = allSections.MultibeamSections.Mark4Reference(sourcePurlin.SectionSize.SectionName, True)
                                                    Dim mb As MultibeamSection = allSections.MultibeamSections(sectionReference)
                                                    If mb IsNot Nothing Then
                                                        .SetSectionName(sectionReference)
                                                    End If
                                                    If importedPurlinOverrideSectionSelection Then
                                                        .RestrictToSectionDepth = importedPurlinRestrictMaximumSectionDepth
                                                    Else
                                                        If mb Is Nothing Then
                                                            .RestrictToSectionDepth = sectionReference.Substring(1, 3)
                                                        Else
                                                            .RestrictToSectionDepth = mb.SectionDepth_mm
                                                        End If
                                                    End If
                                                    purlinsCreated = True
                                                Else
                                                    alongBay.BayPurlins.Remove(_bayPurlin)
                                                End If
                                            End With

                                        End If

                                    Next
                                Next

                                For Each rList As MemberRestraintList In _restraintList
                                    For Each sourceRestraint As Restraint In rList.Restraints

                                        ' Restraints count for the hip raker only when the
                                        ' RafterList lookup of their start support id returns
                                        ' this same hip raker object.
                                        If _frameGeometry.RafterList(sourceRestraint.StartSupportMemberId) Is sourceHipRaker Then

                                            Dim restraintStay As Boolean = sourceRestraint.RestraintType = Restraint.RestraintTypes.Torsional

                                            Dim firstline As New Line3DR(sourceHipRaker.StartCoordinates_mm.ToPoint3DR(), _
                                                         sourceHipRaker.EndCoordinates_mm.ToPoint3DR())
                                            Dim firstlineSlope_radians As Double = firstline.AbsYZSlope_radiansR()
                                            Dim firstOffset As Double = SheetingDimensionOffsetLength_mm(firstlineSlope_radians, maxCladdingDimension_mm)
                                            Dim railXFrom As Double
                                            Dim railXFromYHeight As Double
                                            Dim restraintPositionYFrom As Double

                                            railXFrom = Cos(firstlineSlope_radians) * sourceRestraint.DistanceAlongMember_mm
                                            railXFromYHeight = railXFrom

                                            If firstline.StartPoint.Y > firstline.EndPoint.Y Then
                                                restraintPositionYFrom = firstline.StartPoint.Y - (railXFromYHeight - firstOffset)
                                            Else
                                                restraintPositionYFrom = firstline.StartPoint.Y + (railXFromYHeight - firstOffset)
                                            End If

                                            restraintPositionYFrom = CDbl(String.Format("{0:0.000}", restraintPositionYFrom))

                                            If Not eavesBeamStartOrEndYPositions.Contains(restraintPositionYFrom) Then
                                                eavesBeamStartOrEndYPositions.Add(restraintPositionYFrom)
                                                eavesBeamPositions.Add(restraintStay)
                                                eavesBeamBayPositions.Add(sourceHipRaker.BayPositionAlong)
                                            ElseIf restraintStay Then
                                                eavesBeamPositions(eavesBeamStartOrEndYPositions.IndexOf(restraintPositionYFrom)) = restraintStay
                                            End If

                                        End If

                                    Next
                                Next

                            End If

                        Next

                    Next

                    ' The runs are rebuilt from the collected positions. The clone keeps the
                    ' original order, so j maps a sorted position back to its stay flag and
                    ' bay position. The forward pass works up from the lowest Y until it meets
                    ' a last-position entry, and the backward pass works down from the highest
                    ' Y until it meets a first-position entry.
                    If importedPurlinOverrideLayout AndAlso rafterStartOrEndYPositions.Count > 0 Then
                        Dim rafterPositionsCopy As New ArrayList
                        rafterPositionsCopy = rafterStartOrEndYPositions.Clone()
                        rafterStartOrEndYPositions.Sort()
                        Dim alternator As Integer = 0
                        Dim i As Integer
                        Dim j As Integer
                        For i = 0 To rafterStartOrEndYPositions.Count - 1
                            Dim rafterYPosition As Double = rafterStartOrEndYPositions.Item(i)
                            ' Positions were deduplicated, so this linear search finds exactly
                            ' one match.
                            For j = 0 To rafterPositionsCopy.Count - 1
                                If rafterPositionsCopy(j) = rafterYPosition Then
                                    Exit For
                                End If
                            Next
                            Dim bayPosition As BayPurlin.BayPositions = gridLineMembers(j)
                            If bayPosition = BayPurlin.BayPositions.RightHand Then
                                Exit For
                            End If
                            ' A continuous system alternates MultiBay and SingleBay runs
                            ' starting with MultiBay, while cassette, overlap and
                            ' anticrippling systems always use SingleBay. For example,
                            ' first-position Ys of 1000 and 2500 give MultiBay then SingleBay
                            ' before the pass stops at 12500.
                            Dim firstBayPurlins As BayPurlins = bl.AlongTheBuildingBays(0).BayPurlins
                            Dim spanType As BayPurlin.SpanTypes
                            Select Case importedPurlinSystemType
                                Case BayPurlin.SystemTypes.SingleSpanLengths, BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
                                    spanType = BayPurlin.SpanTypes.SingleSpan
                                Case Else
                                    If alternator Mod 2 = 0 Then
                                        spanType = BayPurlin.SpanTypes.DoubleSpan
                                    Else
                                        spanType = BayPurlin.SpanTypes.SingleSpan
                                    End If
                                    alternator += 1
                            End Select
                            Dim rafterStay As Boolean = CBool(rafterPositions.Item(j))
                            Dim newBayPurlin As BayPurlin
                            newBayPurlin = bl.AlongTheBuildingBays.AddPurlinRunFromY(firstBayPurlins, _
                                                                                 importedPurlinSystemType, _
                                                                                 firstBayPurlins.RemainingNumberOfBaySpans, _
                                                                                 spanType, _
                                                                                 bayPosition, _
                                                                                 importedPurlinPositionFrom, _
                                                                                 rafterYPosition, _
                                                                                 importedPurlinRestrictSectionSelection, _
                                                                                 importedPurlinRestrictMaximumSectionDepth, _
                                                                                 importedPurlinDLim, _
                                                                                 importedPurlinSLim, _
                                                                                 rafterStay)

                        Next

                        ' The alternation restarts so the pass from the other eaves also
                        ' begins with MultiBay.
                        alternator = 0
                        For i = rafterStartOrEndYPositions.Count - 1 To 0 Step -1
                            Dim rafterYPosition As Double = rafterStartOrEndYPositions.Item(i)
                            For j = 0 To rafterPositionsCopy.Count - 1
                                If rafterPositionsCopy(j) = rafterYPosition Then
                                    Exit For
                                End If
                            Next
                            Dim bayPosition As BayPurlin.BayPositions = gridLineMembers(j)
                            If bayPosition = BayPurlin.BayPositions.LeftHand Then
                                Exit For
                            End If
                            Dim firstBayPurlins As BayPurlins = bl.AlongTheBuildingBays(0).BayPurlins
                            Dim spanType As BayPurlin.SpanTypes
                            Select Case importedPurlinSystemType
                                Case BayPurlin.SystemTypes.SingleSpanLengths, BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
                                    spanType = BayPurlin.SpanTypes.SingleSpan
                                Case Else
                                    If alternator Mod 2 = 0 Then
                                        spanType = BayPurlin.SpanTypes.DoubleSpan
                                    Else
                                        spanType = BayPurlin.SpanTypes.SingleSpan
                                    End If
                                    alternator += 1
                            End Select
                            Dim rafterStay As Boolean = CBool(rafterPositions.Item(j))
                            Dim newBayPurlin As BayPurlin
                            newBayPurlin = bl.AlongTheBuildingBays.AddPurlinRunFromY(firstBayPurlins, _
                                                                                 importedPurlinSystemType, _
                                                                                 firstBayPurlins.RemainingNumberOfBaySpans, _
                                                                                 spanType, _
                                                                                 bayPosition, _
                                                                                 importedPurlinPositionFrom, _
                                                                                 rafterYPosition, _
                                                                                 importedPurlinRestrictSectionSelection, _
                                                                                 importedPurlinRestrictMaximumSectionDepth, _
                                                                                 importedPurlinDLim, _
                                                                                 importedPurlinSLim, _
                                                                                 rafterStay)

                        Next
                    End If

                    ' Restraint positions become runs only when no purlin was created from the
                    ' file for this frame. The passes follow the same rules as the
                    ' rafter-derived runs.
                    If Not purlinsCreated AndAlso eavesBeamStartOrEndYPositions.Count > 0 Then
                        Dim eavesBeamPositionsCopy As New ArrayList
                        eavesBeamPositionsCopy = eavesBeamStartOrEndYPositions.Clone()
                        eavesBeamStartOrEndYPositions.Sort()
                        Dim alternator As Integer = 0
                        Dim i As Integer
                        Dim j As Integer
                        For i = 0 To eavesBeamStartOrEndYPositions.Count - 1
                            Dim eavesBeamYPosition As Double = eavesBeamStartOrEndYPositions.Item(i)
                            For j = 0 To eavesBeamPositionsCopy.Count - 1
                                If eavesBeamPositionsCopy(j) = eavesBeamYPosition Then
                                    Exit For
                                End If
                            Next
                            Dim bayPosition As BayPurlin.BayPositions = eavesBeamBayPositions(j)
                            If bayPosition = BayPurlin.BayPositions.RightHand Then
                                Exit For
                            End If
                            Dim firstBayPurlins As BayPurlins = bl.AlongTheBuildingBays(0).BayPurlins
                            Dim spanType As BayPurlin.SpanTypes
                            Select Case importedPurlinSystemType
                                Case BayPurlin.SystemTypes.SingleSpanLengths, BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
                                    spanType = BayPurlin.SpanTypes.SingleSpan
                                Case Else
                                    If alternator Mod 2 = 0 Then
                                        spanType = BayPurlin.SpanTypes.DoubleSpan
                                    Else
                                        spanType = BayPurlin.SpanTypes.SingleSpan
                                    End If
                                    alternator += 1
                            End Select
                            Dim eavesBeamStay As Boolean = CBool(eavesBeamPositions.Item(j))
                            Dim newBayPurlin As BayPurlin
                            newBayPurlin = bl.AlongTheBuildingBays.AddPurlinRunFromY(firstBayPurlins, _
                                                                                 importedPurlinSystemType, _
                                                                                 firstBayPurlins.RemainingNumberOfBaySpans, _
                                                                                 spanType, _
                                                                                 bayPosition, _
                                                                                 importedPurlinPositionFrom, _
                                                                                 eavesBeamYPosition, _
                                                                                 importedPurlinRestrictSectionSelection, _
                                                                                 importedPurlinRestrictMaximumSectionDepth, _
                                                                                 importedPurlinDLim, _
                                                                                 importedPurlinSLim, _
                                                                                 eavesBeamStay)

                        Next

                        ' The alternation restarts for the downward pass, matching the
                        ' rafter-derived runs.
                        alternator = 0
                        For i = eavesBeamStartOrEndYPositions.Count - 1 To 0 Step -1
                            Dim eavesBeamYPosition As Double = eavesBeamStartOrEndYPositions.Item(i)
                            For j = 0 To eavesBeamPositionsCopy.Count - 1
                                If eavesBeamPositionsCopy(j) = eavesBeamYPosition Then
                                    Exit For
                                End If
                            Next
                            Dim bayPosition As BayPurlin.BayPositions = eavesBeamBayPositions(j)
                            If bayPosition = BayPurlin.BayPositions.LeftHand Then
                                Exit For
                            End If
                            Dim firstBayPurlins As BayPurlins = bl.AlongTheBuildingBays(0).BayPurlins
                            Dim spanType As BayPurlin.SpanTypes
                            Select Case importedPurlinSystemType
                                Case BayPurlin.SystemTypes.SingleSpanLengths, BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
                                    spanType = BayPurlin.SpanTypes.SingleSpan
                                Case Else
                                    If alternator Mod 2 = 0 Then
                                        spanType = BayPurlin.SpanTypes.DoubleSpan
                                    Else
                                        spanType = BayPurlin.SpanTypes.SingleSpan
                                    End If
                                    alternator += 1
                            End Select
                            Dim eavesBeamStay As Boolean = CBool(eavesBeamPositions.Item(j))
                            Dim newBayPurlin As BayPurlin
                            newBayPurlin = bl.AlongTheBuildingBays.AddPurlinRunFromY(firstBayPurlins, _
                                                                                 importedPurlinSystemType, _
                                                                                 firstBayPurlins.RemainingNumberOfBaySpans, _
                                                                                 spanType, _
                                                                                 bayPosition, _
                                                                                 importedPurlinPositionFrom, _
                                                                                 eavesBeamYPosition, _
                                                                                 importedPurlinRestrictSectionSelection, _
                                                                                 importedPurlinRestrictMaximumSectionDepth, _
                                                                                 importedPurlinDLim, _
                                                                                 importedPurlinSLim, _
                                                                                 eavesBeamStay)

                        Next
                    End If

                    ' Hipped only: jack rafters and hip rakers at each across-bay supply
                    ' purlins positioned in X.
                    If importedRoofType = BuildingDimensions.RoofTypes.Hipped Then

                        For Each acrossBay As Bay In bl.AcrossTheBuildingBays

                            For Each sourceJackRafter As JackRafter In Me._frameGeometry.JackRafterList
                                With sourceJackRafter

                                    ' A jack rafter belongs to the across-bay when its start Y
                                    ' is within 2 mm of the bay origin Y and both end X values
                                    ' lie within 1 mm of the range from the bay origin X to
                                    ' the frame's far end.
                                    If Math.Abs(.StartCoordinates_mm.y - acrossBay.BayOrigin_mm.Y) < 2 AndAlso _
                                       .StartCoordinates_mm.x >= acrossBay.BayOrigin_mm.X - 1 AndAlso _
                                       .StartCoordinates_mm.x <= dimensionsFrame.Origin_mm.X + dimensionsFrame.Length_mm + 1 AndAlso _
                                       .EndCoordinates_mm.x >= acrossBay.BayOrigin_mm.X - 1 AndAlso _
                                       .EndCoordinates_mm.x <= dimensionsFrame.Origin_mm.X + dimensionsFrame.Length_mm + 1 Then

                                        For Each mPurlinList As MemberPurlinList In _purlinList

                                            For Each sourcePurlin As Purlin In mPurlinList.Purlins

                                                ' The ends are swapped compared with the
                                                ' along-building case: first position pairs with the
                                                ' purlin's end support, and last position with its
                                                ' start support.
                                                If sourceJackRafter.BayPosition <> BayPurlin.BayPositions.LeftHand OrElse sourcePurlin.PurlinEndSupportMember IsNot sourceJackRafter Then
                                                    If sourceJackRafter.BayPosition <> BayPurlin.BayPositions.RightHand OrElse sourcePurlin.PurlinStartSupportMember IsNot sourceJackRafter Then
                                                        Continue For
                                                    End If
                                                End If

                                                Dim purlinStay As Boolean = (sourcePurlin.StayMembers.Count > 0)

                                                Dim _bayPurlin As New BayPurlin()

                                                With _bayPurlin
                                                    .MemberID = sourcePurlin.MemberId
                                                    .SystemType = importedPurlinSystemType
                                                    If sourcePurlin.SupportMembers.Count > 1 Then
                                                        .SpanType = BayPurlin.SpanTypes.DoubleSpan
                                                    Else
                                                        .SpanType = BayPurlin.SpanTypes.SingleSpan
                                                    End If
                                                    .InitialSpanType = .SpanType
                                                    .BayPosition = sourceJackRafter.BayPosition
                                                    .DistanceFromType = importedPurlinPositionFrom
                                                    .RestrictSectionSelection = importedPurlinRestrictSectionSelection
                                                    .DeflectionLimit_Downward = importedPurlinDLim
                                                    .DeflectionLimit_Upward = importedPurlinSLim
                                                    .RafterStay = purlinStay
                                                End With

                                                acrossBay.BayPurlins.Add(_bayPurlin)

                                                With _bayPurlin

                                                    Dim jackLine As New Line3DR(sourceJackRafter.StartCoordinates_mm.ToPoint3DR(), _
                                                                                sourceJackRafter.EndCoordinates_mm.ToPoint3DR())
                                                    ' The slope is taken in the XZ plane and the offsets
                                                    ' are applied to X coordinates, because these
                                                    ' purlins run across the building.
                                                    Dim rafterSlope_radians As Double = jackLine.AbsXZSlope_radiansR()
                                                    Dim lineOffset As Double = SheetingDimensionOffsetLength_mm(rafterSlope_radians, sourcePurlin.SheetingDimension_mm)
                                                    Dim purlinPositionXFrom As Double

                                                    If sourceJackRafter.BayPosition = BayPurlin.BayPositions.LeftHand Then
                                                        purlinPositionXFrom = sourcePurlin.StartCoordinates_mm.x + lineOffset
                                                    Else
                                                        purlinPositionXFrom = sourcePurlin.StartCoordinates_mm.x - lineOffset
                                                    End If

                                                    lineOffset = SheetingDimensionOffsetLength_mm(rafterSlope_radians, maxCladdingDimension_mm)

                                                    If sourceJackRafter.BayPosition = BayPurlin.BayPositions.LeftHand Then
                                                        purlinPositionXFrom -= lineOffset
                                                    Else
                                                        purlinPositionXFrom += lineOffset
                                                    End If

                                                    .DistanceFromValid = .PositionFromX(purlinPositionXFrom)

                                                    If .DistanceFromValid Then
                                                        Dim sectionReference As String = allSections.MultibeamSections.Mark4Reference(sourcePurlin.SectionSize.SectionName, True)
                                                        Dim mb As MultibeamSection = allSections.MultibeamSections(sectionReference)
                                                        If mb IsNot Nothing Then
                                                            .SetSectionName(sectionReference)
                                                        End If
                                                        If importedPurlinOverrideSectionSelection Then
                                                            .RestrictToSectionDepth = importedPurlinRestrictMaximumSectionDepth
                                                        Else
                                                            If mb Is Nothing Then
                                                                .RestrictToSectionDepth = sectionReference.Substring(1, 3)
                                                            Else
                                                                .RestrictToSectionDepth = mb.SectionDepth_mm
                                                            End If
                                                        End If
                                                    Else
                                                        acrossBay.BayPurlins.Remove(_bayPurlin)
                                                    End If
                                                End With

                                            Next

                                        Next

                                    End If

                                End With
                            Next

                            For Each sourceHipRaker As HipRaker In Me._frameGeometry.HipRakerList
                                With sourceHipRaker

                                    If Math.Abs(.StartCoordinates_mm.y - acrossBay.BayOrigin_mm.Y) < 2 AndAlso _
                                       .StartCoordinates_mm.x >= acrossBay.BayOrigin_mm.X - 1 AndAlso _
                                       .StartCoordinates_mm.x <= dimensionsFrame.Origin_mm.X + dimensionsFrame.Length_mm + 1 AndAlso _
                                       .EndCoordinates_mm.x >= acrossBay.BayOrigin_mm.X - 1 AndAlso _
                                       .EndCoordinates_mm.x <= dimensionsFrame.Origin_mm.X + dimensionsFrame.Length_mm + 1 Then

                                        For Each mPurlinList As MemberPurlinList In _purlinList

                                            For Each sourcePurlin As Purlin In mPurlinList.Purlins

                                                ' Only purlins with exactly equal start and end X
                                                ' run across the building and can sit on a hip raker
                                                ' here.
                                                If sourcePurlin.StartCoordinates_mm.x = sourcePurlin.EndCoordinates_mm.x Then

                                                    If sourceHipRaker.BayPositionAcross <> BayPurlin.BayPositions.LeftHand OrElse sourcePurlin.PurlinEndSupportMember IsNot sourceHipRaker Then
                                                        If sourceHipRaker.BayPositionAcross <> BayPurlin.BayPositions.RightHand OrElse sourcePurlin.PurlinStartSupportMember IsNot sourceHipRaker Then
                                                            Continue For
                                                        End If
                                                    End If

                                                    Dim purlinStay As Boolean = (sourcePurlin.StayMembers.Count > 0)

                                                    Dim _bayPurlin As New BayPurlin()

                                                    With _bayPurlin
                                                        .MemberID = sourcePurlin.MemberId
                                                        .SystemType = importedPurlinSystemType
                                                        If sourcePurlin.SupportMembers.Count > 1 Then
                                                            .SpanType = BayPurlin.SpanTypes.DoubleSpan
                                                        Else
                                                            .SpanType = BayPurlin.SpanTypes.SingleSpan
                                                        End If
                                                        .InitialSpanType = .SpanType
                                                        .BayPosition = sourceHipRaker.BayPositionAcross
                                                        .DistanceFromType = importedPurlinPositionFrom
                                                        .RestrictSectionSelection = importedPurlinRestrictSectionSelection
                                                        .DeflectionLimit_Downward = importedPurlinDLim
                                                        .DeflectionLimit_Upward = importedPurlinSLim
                                                        .RafterStay = purlinStay
                                                    End With

                                                    acrossBay.BayPurlins.Add(_bayPurlin)

                                                    With _bayPurlin

                                                        Dim raker As New Line3DR(sourceHipRaker.StartCoordinates_mm.ToPoint3DR(), _
                                                                                 sourceHipRaker.EndCoordinates_mm.ToPoint3DR())
                                                        Dim rakerSlope_radians As Double = raker.AbsXZSlope_radiansR()
                                                        Dim lineOffset As Double = SheetingDimensionOffsetLength_mm(rakerSlope_radians, sourcePurlin.SheetingDimension_mm)
                                                        Dim purlinPositionXFrom As Double

                                                        If sourceHipRaker.BayPositionAcross = BayPurlin.BayPositions.LeftHand Then
                                                            purlinPositionXFrom = sourcePurlin.StartCoordinates_mm.x + lineOffset
                                                        Else
                                                            purlinPositionXFrom = sourcePurlin.StartCoordinates_mm.x - lineOffset
                                                        End If

                                                        lineOffset = SheetingDimensionOffsetLength_mm(rakerSlope_radians, maxCladdingDimension_mm)

                                                        If sourceHipRaker.BayPositionAcross = BayPurlin.BayPositions.LeftHand Then
                                                            purlinPositionXFrom -= lineOffset
                                                        Else
                                                            purlinPositionXFrom += lineOffset
                                                        End If

                                                        .DistanceFromValid = .PositionFromX(purlinPositionXFrom)

                                                        If .DistanceFromValid Then
                                                            Dim sectionReference As String = allSections.MultibeamSections.Mark4Reference(sourcePurlin.SectionSize.SectionName, True)
                                                            Dim mb As MultibeamSection = allSections.MultibeamSections(sectionReference)
                                                            If mb IsNot Nothing Then
                                                                .SetSectionName(sectionReference)
                                                            End If
                                                            If importedPurlinOverrideSectionSelection Then
                                                                .RestrictToSectionDepth = importedPurlinRestrictMaximumSectionDepth
                                                            Else
                                                                If mb Is Nothing Then
                                                                    .RestrictToSectionDepth = sectionReference.Substring(1, 3)
                                                                Else
                                                                    .RestrictToSectionDepth = mb.SectionDepth_mm
                                                                End If
                                                            End If
                                                        Else
                                                            acrossBay.BayPurlins.Remove(_bayPurlin)
                                                        End If
                                                    End With
                                                End If

                                            Next

                                        Next

                                    End If

                                End With
                            Next

                        Next

                    End If

                Next


                ' Second pass: purlins in the same frame whose start Y values agree within 0.2
                ' mm are treated as one run. StartBayIndex takes the first match found in bay
                ' order, and the span count runs from the lowest matching bay to this bay.
                For Each frameDimensions As BuildingDimensionsFrame In destinationObject.BuildingDimensions.BuildingDimensionsFrames
                    With frameDimensions.BuildingBays
                        For Each alongBay As Bay In .AlongTheBuildingBays
                            For Each _bayPurlin As BayPurlin In alongBay.BayPurlins
                                _bayPurlin.StartBayIndex = -1
                                Dim startBayIndex1 As Integer = alongBay.Index
                                Dim offset As Integer = 1
                                Dim testY As Double = _bayPurlin.StartCoordinates_mm.Y
                                For Each bay2 As Bay In .AlongTheBuildingBays
                                    For Each _bayPurlin2 As BayPurlin In bay2.BayPurlins
                                        ' A purlin always matches itself, so StartBayIndex
                                        ' never stays at −1 after this loop.
                                        If Math.Abs(_bayPurlin2.StartCoordinates_mm.Y - testY) < 0.2 Then
                                            If bay2.Index < startBayIndex1 Then startBayIndex1 = bay2.Index
                                            With _bayPurlin
                                                If .StartBayIndex = -1 Then
                                                    .StartBayIndex = bay2.Index
                                                    .StartBaySpanType = _bayPurlin2.SpanType
                                                    .StartPurlinID = _bayPurlin2.MemberID
                                                End If
                                            End With
                                        End If
                                    Next
                                Next
                                ' For example, matching purlins in bays 0, 1 and 2 give the
                                ' bay 2 purlin three spans, or four when it is MultiBay.
                                ' BaySpan is always set to 1.
                                _bayPurlin.NumberOfBaySpans = alongBay.Index - startBayIndex1 + 1
                                If _bayPurlin.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                                    _bayPurlin.NumberOfBaySpans += 1
                                End If
                                _bayPurlin.BaySpan = offset
                            Next
                        Next
                        ' Same linking for across-bays, also keyed on start Y within 0.2 mm.
                        For Each acrossBay As Bay In .AcrossTheBuildingBays
                            For Each _bayPurlin As BayPurlin In acrossBay.BayPurlins
                                _bayPurlin.StartBayIndex = -1
                                Dim startBayIndex1 As Integer = acrossBay.Index
                                Dim offset As Integer = 1
                                Dim testY As Double = _bayPurlin.StartCoordinates_mm.Y
                                For Each bay2 As Bay In .AcrossTheBuildingBays
                                    For Each _bayPurlin2 As BayPurlin In bay2.BayPurlins
                                        If Math.Abs(_bayPurlin2.StartCoordinates_mm.Y - testY) < 0.2 Then
                                            If bay2.Index < startBayIndex1 Then startBayIndex1 = bay2.Index
                                            With _bayPurlin
                                                If .StartBayIndex = -1 Then
                                                    .StartBayIndex = bay2.Index
                                                    .StartBaySpanType = _bayPurlin2.SpanType
                                                    .StartPurlinID = _bayPurlin2.MemberID
                                                End If
                                            End With
                                        End If
                                    Next
                                Next
                                _bayPurlin.NumberOfBaySpans = acrossBay.Index - startBayIndex1 + 1
                                If _bayPurlin.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                                    _bayPurlin.NumberOfBaySpans += 1
                                End If
                                _bayPurlin.BaySpan = offset
                            Next
                        Next
                    End With
                Next

            Else
                ' The building dimensions have already been written, but no purlins were
                ' built.
                Return "Import Cancelled"
            End If

        End If

        ' The path is recorded only on success, so a project from an aborted or cancelled
        ' import keeps its previous PortalTransferPath.
        destinationObject.PortalTransferPath = _transferDocument

        Return ""

' The jump target for the frame regularity and roof type aborts, all of which happen before any
' building dimensions are written to the project.
errorExit:
        Return errorMessage

    End Function
#End Region


    ''' <summary>
    ''' Works back from a column top to the wall height. Half the rafter depth over cos(slope)
    ''' plus tan(slope) times half the column depth is removed, tan(slope) times the face offset
    ''' is removed, and the roof offset over cos(slope) is added back.
    ''' </summary>
    Private Function WallHeightFromColumnTop_mm(ByVal columnTop_mm As Double, _
                                                ByVal rafterSlope_degrees As Double, _
                                                ByVal offsetFromRoof_mm As Double, _
                                                ByVal offsetFromFace_mm As Double, _
                                                ByVal halfRafterSectionDepth_mm As Double, _
                                                ByVal halfColumnSectionDepth_mm As Double) As Double

        Dim rafterSlopeRadians As Double = rafterSlope_degrees * (PI / 180)

        Dim uprightHeightFromRoofTop As Double

        uprightHeightFromRoofTop = halfRafterSectionDepth_mm / Cos(rafterSlopeRadians)
        uprightHeightFromRoofTop += Tan(rafterSlopeRadians) * halfColumnSectionDepth_mm

        Dim roofside As Double = offsetFromRoof_mm / Cos(rafterSlopeRadians)
        Dim faceside As Double = (Tan(rafterSlopeRadians) * offsetFromFace_mm)

        ' For example, a top of 5000 at 10° with roof offset 300, face offset 400, half rafter
        ' 250 and half column 200 gives 5000 − (289.1 + 70.5) + 304.6 ≈ 4945.0. At 0° this
        ' reduces to top minus half the rafter depth plus the roof offset.
        WallHeightFromColumnTop_mm = columnTop_mm - (uprightHeightFromRoofTop + faceside) + roofside

    End Function

    Private Function ApexHeightFromRafterSlopeTop_mm(ByVal rafterSlopeTop_mm As Double, _
                                                     ByVal roofType As BuildingDimensions.RoofTypes, _
                                                     ByVal rafterSlope_degrees As Double, _
                                                     ByVal offsetFromRoof_mm As Double, _
                                                     ByVal offsetFromFace_mm As Double) As Double

        ' VB names are case-insensitive, so this assigns the function's own return variable.
        apexHeightFromRafterSlopeTop_mm = 0

        ' At zero slope the roof offset adds straight up, avoiding the trigonometry.
        If rafterSlope_degrees = 0 Then
            apexHeightFromRafterSlopeTop_mm = offsetFromRoof_mm
        Else

            Dim rafterSlopeRadians As Double = rafterSlope_degrees * (PI / 180)
            apexHeightFromRafterSlopeTop_mm += offsetFromRoof_mm / Cos(rafterSlopeRadians)

            ' Only Monopitch adds the face term, tan(slope) times the face offset. Every other
            ' roof type keeps just the roof offset over cos(slope).
            Select Case roofType
                Case BuildingDimensions.RoofTypes.Hipped
                Case BuildingDimensions.RoofTypes.MonoPitched
                    apexHeightFromRafterSlopeTop_mm += (Tan(rafterSlopeRadians) * offsetFromFace_mm)
                Case BuildingDimensions.RoofTypes.DuoPitched
                Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                Case BuildingDimensions.RoofTypes.Mansard
            End Select

        End If



        ' The result is the rafter top plus the build-up height. For example, 6000 at 10° with
        ' a roof offset of 300 gives about 6304.6.
        Return (rafterSlopeTop_mm + apexHeightFromRafterSlopeTop_mm)

    End Function

    '****************************************************************************************************
    Public Sub CopyFromProject(ByVal sourceObject As Project, ByVal programName As String)

        ' Only the purlin section is stamped, because it is the only section this method
        ' rewrites.
        With _purlinList.ChangeControl
            .ProgramName = programName
            .TimeStamp = Now()
        End With

        Dim roofPurlinDistanceFromRafterTopFlange_mm As Double

        Dim roofSheetingDimension As Single = sourceObject.BuildingDimensions.RoofSheetingDimension_mm
        roofPurlinDistanceFromRafterTopFlange_mm = Sections.Sections.SharedInstance.UniversalSection(sourceObject.BuildingDimensions.RoofRafterSectionName).SectionDepth_mm / 2
        ' The reverse of the import's subtraction: roof sheeting plus half the roof rafter
        ' depth. For example, 50 + 250 = 300 is written as every purlin's sheeting dimension.
        Dim maxCladdingDimension_mm As Double = roofSheetingDimension + roofPurlinDistanceFromRafterTopFlange_mm

        Dim endBayIndex As Integer
        Dim startBayIndex As Integer
        Dim startPoint_mm As Point3DF
        Dim endPoint_mm As Point3DF
        Dim mpl As MemberPurlinList


        '****************************************************************************************************
        For Each bdf As BuildingDimensionsFrame In sourceObject.BuildingDimensions.BuildingDimensionsFrames

            Dim bl2 As BuildingBays = bdf.BuildingBays
            ' Index of the last along-bay. Support lines beyond it fall back to the frame's
            ' end position.
            Dim j As Integer = bl2.AlongTheBuildingBays.Count - 1
            ' These are declared per frame, not per bay, so when a bay has no matching rafter
            ' or hip raker they keep the previous bay's values.
            Dim mp1 As MemberPurlinList
            Dim mp2 As MemberPurlinList
            Dim id1 As Object
            Dim id2 As Object
            Dim id11 As String
            Dim id21 As String

            For Each alongBay As Bay In bl2.AlongTheBuildingBays

                startBayIndex = alongBay.Index

                ' A bay's first- and last-position support is looked up as a rafter, falling
                ' back to a hip raker.
                id1 = _frameGeometry.RafterList( _
                    bdf.Origin_mm, _
                    bdf.Width_mm, _
                    alongBay.BayOrigin_mm, BayPurlin.BayPositions.LeftHand)
                If id1 Is Nothing Then
                    id1 = _frameGeometry.HipRakerList( _
                    bdf.Origin_mm, _
                    bdf.Width_mm, _
                    alongBay.BayOrigin_mm, BayPurlin.BayPositions.LeftHand, True)
                    If id1 IsNot Nothing Then
                        id11 = DirectCast(id1, HipRaker).MemberId
                    End If
                Else
                    id11 = (DirectCast(id1, Rafter)).MemberId
                End If
                ' The existing purlins on that support are cleared so the project's purlins
                ' replace them instead of adding to them.
                If id1 IsNot Nothing Then
                    mp1 = _purlinList(id11)
                    If mp1 IsNot Nothing Then
                        mp1.Purlins.Clear()
                        mp1.Sleeves.Clear()
                    End If
                End If

                id2 = _frameGeometry.RafterList( _
                    bdf.Origin_mm, _
                    bdf.Width_mm, _
                    alongBay.BayOrigin_mm, BayPurlin.BayPositions.RightHand)
                If id2 Is Nothing Then
                    id2 = _frameGeometry.HipRakerList( _
                    bdf.Origin_mm, _
                    bdf.Width_mm, _
                    alongBay.BayOrigin_mm, BayPurlin.BayPositions.RightHand, True)
                    If id2 IsNot Nothing Then
                        id21 = DirectCast(id2, HipRaker).MemberId
                    End If
                Else
                    id21 = (DirectCast(id2, Rafter)).MemberId
                End If
                If id2 IsNot Nothing Then
                    mp2 = _purlinList(id21)
                    If mp2 IsNot Nothing Then
                        mp2.Purlins.Clear()
                        mp2.Sleeves.Clear()
                    End If
                End If

                For Each sourceBayPurlin As BayPurlin In alongBay.BayPurlins

                    Dim bayRafter As Object
                    Dim bayRafterMemberId As String

                    If sourceBayPurlin.BayPosition = BayPurlin.BayPositions.LeftHand Then
                        mpl = mp1
                        bayRafter = id1
                        bayRafterMemberId = id11
                    Else
                        mpl = mp2
                        bayRafter = id2
                        bayRafterMemberId = id21
                    End If

                    ' A support with no purlin list gets a new one, keyed by its member id,
                    ' which is reused by the later purlins of the bay.
                    If mpl Is Nothing Then

                        mpl = New MemberPurlinList()
                        With mpl
                            .Parent = _purlinList
                            .ParentMemberId = bayRafterMemberId
                        End With
                        _purlinList.Add(mpl)

                        If sourceBayPurlin.BayPosition = BayPurlin.BayPositions.LeftHand Then
                            mp1 = mpl
                        Else
                            mp2 = mpl
                        End If

                    End If

                    ' Bay i lies between support lines i and i+1, so a SingleBay purlin spans
                    ' two support lines and a MultiBay purlin three.
                    Select Case sourceBayPurlin.SpanType
                        Case BayPurlin.SpanTypes.DoubleSpan
                            endBayIndex = startBayIndex + 2
                        Case BayPurlin.SpanTypes.SingleSpan
                            endBayIndex = startBayIndex + 1
                    End Select

                    Dim newPurlin As New Purlin()

                    With newPurlin
                        .Parent = mpl.Purlins
                        .MemberId = _purlinList.NextUniqueID
                        ' Every written purlin gets the same sheeting dimension, whatever its
                        ' position.
                        .SheetingDimension_mm = maxCladdingDimension_mm
                        ' The project section name is mapped back with Mark3Reference, and
                        ' fixed manufacturer and range strings are written with it.
                        .SectionSize.SectionName = Sections.Sections.SharedInstance.MultibeamSections.Mark3Reference(sourceBayPurlin.SelectedSectionName)
                        .SectionSize.Manufacturer = "Fabrikam"
                        .SectionSize.RangeName = "MultiBeam"

                        Dim supportBayIndex As Integer
                        Dim supportBay As Bay
                        Dim supportRafterId As Object
                        Dim supportRafterMemberId As String
                        For supportBayIndex = startBayIndex To endBayIndex
                            ' Support lines past the last bay use the frame's far end (origin
                            ' X plus length). For example, a MultiBay purlin in the last bay
                            ' uses that end position for both of its later supports.
                            If supportBayIndex > j Then
                                startPoint_mm = bdf.Origin_mm
                                endPoint_mm = New Point3DF(startPoint_mm.X + bdf.Length_mm, bdf.Origin_mm.Y, bdf.Origin_mm.Z)
                                supportRafterId = _frameGeometry.RafterList(bdf.Origin_mm, bdf.Width_mm, endPoint_mm, sourceBayPurlin.BayPosition)
                                If supportRafterId Is Nothing Then
                                    supportRafterId = _frameGeometry.HipRakerList(bdf.Origin_mm, bdf.Width_mm, endPoint_mm, sourceBayPurlin.BayPosition, True)
                                    If supportRafterId IsNot Nothing Then
                                        supportRafterMemberId = DirectCast(supportRafterId, HipRaker).MemberId
                                    End If
                                Else
                                    supportRafterMemberId = (DirectCast(supportRafterId, Rafter)).MemberId
                                End If
                            Else
                                supportBay = bdf.BuildingBays.AlongTheBuildingBays(supportBayIndex)
                                supportRafterId = _frameGeometry.RafterList(bdf.Origin_mm, bdf.Width_mm, supportBay.BayOrigin_mm, sourceBayPurlin.BayPosition)
                                If supportRafterId Is Nothing Then
                                    supportRafterId = _frameGeometry.HipRakerList(bdf.Origin_mm, bdf.Width_mm, supportBay.BayOrigin_mm, sourceBayPurlin.BayPosition, True)
                                    If supportRafterId IsNot Nothing Then
                                        supportRafterMemberId = DirectCast(supportRafterId, HipRaker).MemberId
                                    End If
                                Else
                                    supportRafterMemberId = (DirectCast(supportRafterId, Rafter)).MemberId
                                End If
                            End If
                            ' The purlin's own support is not listed as a support member, but
                            ' it is listed as a stay member when the bay purlin has a rafter
                            ' stay.
                            If supportBayIndex > alongBay.Index Then
                                Dim newSupportMember As New SupportMember()
                                With newSupportMember
                                    .Parent = newPurlin.SupportMembers
                                    .MemberId = supportRafterMemberId
                                    newPurlin.SupportMembers.Add(newSupportMember)
                                End With
                            End If
                            If sourceBayPurlin.RafterStay Then
                                Dim newStayMember As New StayMember
                                With newStayMember
                                    .MemberId = supportRafterMemberId
                                    newPurlin.StayMembers.Add(newStayMember)
                                End With
                            End If
                        Next

                        ' The start and end supports are the bay's own member and the last
                        ' support found, with their order swapped for last-position purlins.
                        If sourceBayPurlin.BayPosition = BayPurlin.BayPositions.LeftHand Then
                            newPurlin.SetStartAndEndSupportMembers(bayRafter, supportRafterId)
                        Else
                            newPurlin.SetStartAndEndSupportMembers(supportRafterId, bayRafter)
                        End If

                        newPurlin.PositionFromY(sourceBayPurlin.StartCoordinates_mm.Y)

                    End With

                    mpl.Purlins.Add(newPurlin)

                    ' A sleeve 1000 long is centred on the new purlin's start. Its section
                    ' comes from the catalogue's sleeve reference when the section is known.
                    If sourceBayPurlin.SleevedToPreviousBayPurlin Then

                        Dim newSleeve As New Sleeve()

                        With newSleeve
                            .DistanceAlongMember_mm = newPurlin.DistanceAlongMember_mm
                            .Length_mm = 1000
                            .CentreCoordinates_mm = newPurlin.StartCoordinates_mm
                            Dim ms As MultibeamSection = Sections.Sections.SharedInstance.MultibeamSections(sourceBayPurlin.SelectedSectionName)
                            If ms IsNot Nothing Then
                                .SectionSize.SectionName = ms.SleeveReference
                            End If
                            .SectionSize.Manufacturer = "Fabrikam"
                            .SectionSize.RangeName = "MultiBeam"
                        End With

                        mpl.Sleeves.Add(newSleeve)

                    End If

                Next

            Next

            If bdf.RoofType = BuildingDimensions.RoofTypes.Hipped Then

                j = bl2.AcrossTheBuildingBays.Count - 1
                For Each acrossBay As Bay In bl2.AcrossTheBuildingBays

                Next

            End If

        Next

    End Sub

    '****************************************************************************************************
    Public Function RoofRafterSectionName() As String

        ' Starting at 0 means a rafter whose highest Z is 0 or less is never chosen. Nothing
        ' is returned when no rafter lies on a grid line.
        Dim highestRafterMember_mm As Double = 0
        Dim highestSectionName As String = Nothing

        'Use highest rafter member
        For Each frameGridLine As GridLine In _frameGeometry.GridLineList

            Dim mansardRafter1ArrayList As New System.Collections.ArrayList

            For Each roofRafter As Rafter In _frameGeometry.RafterList

                If roofRafter.StartCoordinates_mm.x = frameGridLine.DistanceAlongBuilding_mm Then
                    mansardRafter1ArrayList.Add(roofRafter)
                End If

            Next

            ' Sorting only decides which of several equally high rafters wins, because the
            ' strict comparison keeps the first.
            mansardRafter1ArrayList.Sort()

            For Each roofRafter As Rafter In mansardRafter1ArrayList

                If roofRafter.MaximumZCoordinate_mm > highestRafterMember_mm Then
                    highestRafterMember_mm = roofRafter.MaximumZCoordinate_mm
                    highestSectionName = roofRafter.SectionName
                End If

            Next

        Next

        Return highestSectionName

    End Function

    '****************************************************************************************************
    Public Function PurlinMaximumSheetingDimension_mm() As Double

        ' Double.MinValue is returned when there are no purlins. Callers test for that value
        ' to fall back to cladding dimensions.
        Dim sheetDimension_mm As Double = Double.MinValue

        For Each mpl As MemberPurlinList In _purlinList
            For Each sourcePurlin As Purlin In mpl.Purlins
                sheetDimension_mm = Max(sheetDimension_mm, sourcePurlin.SheetingDimension_mm)
            Next
        Next

        Return sheetDimension_mm

    End Function

    '****************************************************************************************************
    Public Function PurlinMaximumSheetingDimension_mm(ByVal supportMemberId As String) As Double

        ' Only the purlins on the given support member count, and Double.MinValue is returned
        ' when that member has no list or no purlins.
        Dim mpl As MemberPurlinList = _purlinList(supportMemberId)
        Dim sheetDimension_mm As Double = Double.MinValue

        If mpl IsNot Nothing Then
            For Each sourcePurlin As Purlin In mpl.Purlins
                sheetDimension_mm = Max(sheetDimension_mm, sourcePurlin.SheetingDimension_mm)
            Next
        End If

        Return sheetDimension_mm

    End Function

    '****************************************************************************************************
    Public Function RailMaximumSheetingDimension_mm() As Double

        ' Largest wall rail sheeting dimension, or Double.MinValue when there are no rails.
        Dim sheetDimension_mm As Double = Double.MinValue

        For Each mrl As MemberRailList In _railList
            For Each sourceRail As Rail In mrl.Rails
                sheetDimension_mm = Max(sheetDimension_mm, sourceRail.SheetingDimension_mm)
            Next
        Next

        Return sheetDimension_mm

    End Function

    '****************************************************************************************************
    Public Function RailMaximumSheetingDimension_mm(ByVal supportMemberId As String) As Double

        ' Rails on one column only. Double.MinValue tells the caller to fall back to the
        ' project's wall value.
        Dim mrl As MemberRailList = _railList(supportMemberId)
        Dim sheetDimension_mm As Double = Double.MinValue

        If mrl IsNot Nothing Then
            For Each sourceRail As Rail In mrl.Rails
                sheetDimension_mm = Max(sheetDimension_mm, sourceRail.SheetingDimension_mm)
            Next
        End If

        Return sheetDimension_mm

    End Function
    '****************************************************************************************************
    Public Function MaximumCladdingDimension_mm() As Double

        Dim cladDimension_mm As Double = Double.MinValue

        For Each mrl As MemberRestraintList In _restraintList
            With mrl
                ' Only restraint lists whose parent member resolves to a rafter count, so wall
                ' restraints never set the roof cladding dimension.
                If _frameGeometry.RafterList(.ParentMemberId) IsNot Nothing Then
                    cladDimension_mm = Max(cladDimension_mm, .CladdingDimension)
                End If
            End With
        Next

        Return cladDimension_mm

    End Function

    '****************************************************************************************************
    Public Function MaximumCladdingDimension_mm(ByVal supportMemberId As String) As Double

        ' Unlike the parameterless version, there is no rafter check here, and an unknown
        ' member gives Double.MinValue.
        Dim mrl As MemberRestraintList = _restraintList(supportMemberId)
        Dim cladDimension_mm As Double = Double.MinValue

        If mrl IsNot Nothing Then
            cladDimension_mm = mrl.CladdingDimension
        End If

        Return cladDimension_mm

    End Function

    '****************************************************************************************************
    Public Function RoofSheetingDimension_mm() As Single

        Dim roofSheetingSectionDepth_mm As Single
        Dim sheetDimension_mm As Double

        ' The highest rafter's section is looked up before the sentinel test, so that rafter
        ' must exist and be catalogued even when there are no purlins.
        roofSheetingSectionDepth_mm = Sections.Sections.SharedInstance.UniversalSection(RoofRafterSectionName).SectionDepth_mm

        sheetDimension_mm = PurlinMaximumSheetingDimension_mm()

        If sheetDimension_mm = Double.MinValue Then
            Return Single.MinValue

        Else
            ' For example, a purlin sheeting dimension of 300 on a rafter 500 deep gives 50.
            Return CSng(sheetDimension_mm - roofSheetingSectionDepth_mm / 2)
        End If

    End Function

    '****************************************************************************************************
    Public Function SheetingDimensionOffsetLength_mm( _
        ByVal supportSlope_radians As Double, _
        ByVal sheetingDimension_mm As Double _
    ) As Double

        ' Distance the sheeting build-up moves a purlin along a slope seen in plan. For
        ' example, sin 10° × 300 ≈ 52.1.
        SheetingDimensionOffsetLength_mm = Sin(supportSlope_radians) * sheetingDimension_mm

    End Function

    '****************************************************************************************************
    Public Function SheetingDimensionOffsetHeight_mm(ByVal supportSlope_radians As Double, ByVal sheetingDimension_mm As Double) As Double

        ' The matching height, cos(slope) times the sheeting dimension. For example, cos 10° ×
        ' 300 ≈ 295.4.
        Return Cos(supportSlope_radians) * sheetingDimension_mm

    End Function

    '****************************************************************************************************
    Private Function DateMax(val1 As DateTime, val2 As DateTime) As DateTime

        ' DateTime.MinValue is treated as unset, so the other value wins. For example, an
        ' unset time against any set time returns the set time.
        If val1 = DateTime.MinValue Then Return val2
        If val2 = DateTime.MinValue Then Return val1

        Return New System.DateTime(Max(val1.Ticks, val2.Ticks))

    End Function

    '****************************************************************************************************
    Public Shared Function DateMin(val1 As DateTime, val2 As DateTime) As DateTime

        ' The same unset rule makes DateMin ignore DateTime.MinValue. Otherwise it would
        ' always win as the earliest time.
        If val1 = DateTime.MinValue Then Return val2
        If val2 = DateTime.MinValue Then Return val1

        Return New System.DateTime(Min(val1.Ticks, val2.Ticks))

    End Function

    '****************************************************************************************************
    Public Sub CopyTo(ByVal destinationObject As PortalTransfer)

        ' Properties are paired by index and copied only where the names match. Both objects
        ' are of the same type here, so their property lists line up.
        Dim l1 As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me)
        Dim l2 As PropertyDescriptorCollection = TypeDescriptor.GetProperties(destinationObject)
        Dim i As Integer
        For i = 0 To l1.Count - 1

            If l2.Item(i).Name = l1.Item(i).Name Then _
                l2.Item(i).SetValue(destinationObject, l1.Item(i).GetValue(Me))

        Next

    End Sub

End Class
