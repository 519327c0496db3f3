Imports Evriria
Imports Evriria.Solrorel
Imports Evriria.Solrorel.Design
Imports Evriria.Solrorel.Design.Projects.BuildingDimensions
Imports System.Drawing.Drawing2D

''' <summary>
''' Outline of a building frame whose path is chosen by the roof type. The building dimensions,
''' frame count and pitch values are only stored at construction.
''' </summary>
Public Class NumberOfFramesGraphic
    Inherits ShapeGraphic
    Private _WallHeight As Integer
    Private _BuildingWidth As Integer
    Private _BuilidngHeight As Integer
    Private _LengthofFaces1and3 As Integer
    Private _lengthofFaces2and4 As Integer
    ''' <summary>
    ''' Chooses which branch Path takes.
    ''' </summary>
    Private _RoofType As RoofTypes
    Private _RoofPitch As Integer
    Private _buildingheight As Integer
    Private _NoOFframes As Integer
    Private _p As Rectangle
    Private _p2 As Rectangle
    Private _p3 As Rectangle
    Private _pts() As PointF
    Private _pts1() As PointF
    Private _pts2() As PointF
    Private _pts3() As PointF
    Private _pts4() As PointF
    Private _pts5() As PointF
    Private _pts6() As PointF
    Private _pts7() As PointF
    Private _pts8() As PointF
    Private _pts9() As PointF
    Private _pts10() As PointF
    Private _pts11() As PointF
    Private _pts12() As PointF
    Private _pts13() As PointF
    Private _pts14() As PointF
    Private _pts15() As PointF
    Private _pts16() As PointF
    Private _face1roofpitch As Integer
    Private _face3roofpitch As Integer
    Private _RoofPitches As Integer
    Private _RoofApex As Integer

    Public Property RoofType() As RoofTypes
        Get
            Return _RoofType
        End Get
        Set(ByVal Value As RoofTypes)
            ' Path reads this on every call, so changing it changes the next outline without
            ' rebuilding anything else.
            _RoofType = Value
        End Set
    End Property
    ''' <summary>
    ''' Records the wall height, face lengths, frame count, roof type and pitch values exactly as
    ''' given. Nothing is validated or computed here.
    ''' </summary>
    Public Sub New(ByVal WallHeight As Integer, ByVal lengthoffaces1and3 As Integer, ByVal lengthoffaces2and4 As Integer, ByVal NumberOfframes As Integer, ByVal RoofType As RoofTypes, ByVal roofpitch As Integer, ByVal Face1RoofPitch As Integer, ByVal Face3RoofPitch As Integer, ByVal RoofPitches As Integer, ByVal RoofApex As Integer)

        _WallHeight = WallHeight
        _LengthofFaces1and3 = lengthoffaces1and3
        _RoofType = RoofType
        _NoOFframes = NumberOfframes
        _RoofPitch = roofpitch
        _RoofType = RoofType
        _lengthofFaces2and4 = lengthoffaces2and4
        _face1roofpitch = Face1RoofPitch
        _face3roofpitch = Face3RoofPitch
        _RoofPitches = RoofPitches
        _RoofApex = RoofApex
    End Sub
    Public Overrides Function Path() As GraphicsPath

        Dim framePath As New GraphicsPath

        ' Every listed roof type adds the rectangle _p, and only MonoPitched (a lean-to) also adds the polygon
        ' _pts. A roof type outside these five adds nothing, so the path comes back empty.
        Select Case (_RoofType)
            Case RoofTypes.MonoPitched
                framePath.AddRectangle(_p)
                framePath.AddPolygon(_pts)
            Case RoofTypes.FlatWithSharpEaves
                framePath.AddRectangle(_p)
            Case RoofTypes.FlatWithParapets
                framePath.AddRectangle(_p)
            Case RoofTypes.FlatWithMansardEaves
                framePath.AddRectangle(_p)
            Case RoofTypes.FlatWithCurvedEaves
                framePath.AddRectangle(_p)

        End Select

        ' A new path is built each call, and nothing from it is kept in the fields.
        Return framePath
    End Function
    Public Overrides Function ToDXF() As String

    End Function
End Class
