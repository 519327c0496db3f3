Imports System.Drawing.Drawing2D

''' <summary>
''' Plan-view graphic of the roof bays, sized from the face lengths; its bay positions are
''' summed once in the constructor and then read by the CheckBay methods.
''' </summary>
Public Class BayGraphic : Inherits ShapeGraphic
    Private _NumberOfBaysAlongthebuilding As Double
    Private _AlongTheBuildingGeneralBaySize As Double
    Private _AlongTheBuildingarray() As Single
    Private _NumberOfBaysAcrossTheBuilding As Integer
    Private _AcrossTheBuildingGeneralBaySize As Single
    Private _AcrosstheBuildingarray() As Single
    Private _LengthOfFaces2and4 As Single
    Private _LengthOfFaces1and3 As Single
    Private _ApexHeight As Single
    Private _roofPitch As Single
    Private _wallheight As Single
    Private _RoofType As Projects.BuildingDimensions.RoofTypes
    Private _stringheightf1 As Integer
    Private _stringwidthf1 As Integer
    Private _AlongBayArray() As Double
    Private _AcrossBayArray() As Double
    Private _Planangle As Double
    ''' <summary>
    ''' Running totals of the along-the-building bay sizes, so each entry is the distance from
    ''' the start to the end of that bay. The constructor resizes this from its one-element
    ''' start to one entry per bay.
    ''' </summary>
    Private _Accumulativetotal() As Single = New Single(0) {}
    ''' <summary>
    ''' The same running totals as _Accumulativetotal, stored in reverse order so CheckBay1 can
    ''' work from the far end of the building.
    ''' </summary>
    Private _Accumulativetotal2() As Single = New Single(0) {}
    Private _RoofPitchFace1 As Double
    Private _RoofPitchFace3 As Double
    Private _hippedRoofPitch As Double
    Private _scalingfactor1 As Integer
    Private _RoofOpp As Double
    Private roofplanangle_degrees As Double
    Private _f1 As Font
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
    ''' <summary>
    ''' Font pixel size and drawing scale, taken from the longer face length divided by 50 and
    ''' kept at 1 or above.
    ''' </summary>
    Private _scalingFactor As Integer

    ''' <summary>
    ''' Converttoplan reads _hippedRoofPitch and _LengthOfFaces2and4, so those fields must be
    ''' assigned before _Planangle is set.
    ''' </summary>
    Sub New(ByVal NumberOfBaysAlongTheBuilding As Integer, ByVal AcrossthebuildingGeneralBaySize As Integer, ByVal Acrossthebuildingarray() As Single, ByVal NoOfBaysAcrossTheBuilding As Integer, ByVal AlongTheBuildingGeneralBaySize As Single, ByVal AlongtheBuildingarray() As Single, ByVal LengthOfFaces1and3 As Single, ByVal LengthOfFaces2and4 As Single, ByVal RoofPitch As Single, ByVal RoofPitchFace1 As Single, ByVal RoofPitchFace3 As Single, ByVal wallheight As Single, ByVal apexheight As Single, ByVal RoofType As Projects.BuildingDimensions.RoofTypes, ByVal HippedRoofPitch As Single)
        _NumberOfBaysAlongthebuilding = NumberOfBaysAlongTheBuilding
        _AlongTheBuildingGeneralBaySize = AlongTheBuildingGeneralBaySize
        _AlongTheBuildingarray = AlongtheBuildingarray
        _NumberOfBaysAcrossTheBuilding = NoOfBaysAcrossTheBuilding
        _AcrossTheBuildingGeneralBaySize = AcrossthebuildingGeneralBaySize
        _AcrosstheBuildingarray = Acrossthebuildingarray
        _LengthOfFaces2and4 = LengthOfFaces2and4
        _LengthOfFaces1and3 = LengthOfFaces1and3
        _ApexHeight = apexheight
        _wallheight = wallheight
        _roofPitch = RoofPitch
        _RoofType = RoofType
        _RoofPitchFace1 = RoofPitchFace1
        _RoofPitchFace3 = RoofPitchFace3
        _hippedRoofPitch = HippedRoofPitch
        _Planangle = Converttoplan()
        Dim k As Integer
        Dim RunningBayTotal As Single
        Dim Intscalingfactor As Integer
        Dim AccumulativebaysizeAlongthebuilding As Single
        ' This bitmap only gives a Graphics object for MeasureString; nothing is drawn on it.
        Dim img As New Bitmap(256, 256, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim ig As Graphics = Graphics.FromImage(img)
        If LengthOfFaces2and4 > LengthOfFaces1and3 Then
            ' Assigning a Single to an Integer rounds to the nearest whole number, with halves
            ' going to the even one. For example, 125 / 50 = 2.5 gives 2, and 175 / 50 = 3.5
            ' gives 4.
            _scalingFactor = LengthOfFaces2and4 / 50
        Else : _scalingFactor = LengthOfFaces1and3 / 50
        End If

        If _scalingFactor <= 1 Then _scalingFactor = 1
        _scalingfactor1 = _scalingFactor / 2
        If _scalingfactor1 <= 1 Then _scalingfactor1 = 1
        _f1 = New Font("Tahoma", CType(_scalingFactor, Single), FontStyle.Regular, GraphicsUnit.Pixel)
        _stringheightf1 = ig.MeasureString("1", _f1).Height
        _stringwidthf1 = ig.MeasureString("00000000", _f1).Width
        ig.Dispose()
        img.Dispose()
        Intscalingfactor = _scalingFactor / 2
        RunningBayTotal = 0
        ' Both totals arrays get one slot per along-the-building bay, so an empty bay array
        ' leaves them empty.
        ReDim _Accumulativetotal(_AlongTheBuildingarray.Length - 1)
        ReDim _Accumulativetotal2(_AlongTheBuildingarray.Length - 1)
        ' For bay sizes 6, 6 and 5, the running totals are 6, 12 and 17, and the reversed copy
        ' is 17, 12 and 6.
        For k = 0 To _AlongTheBuildingarray.Length - 1
            RunningBayTotal = RunningBayTotal + _AlongTheBuildingarray(k)
            _Accumulativetotal(k) = RunningBayTotal
            _Accumulativetotal2(k) = RunningBayTotal
        Next
        Array.Reverse(_Accumulativetotal2)
        ' The width adds the measured width of "00000000" and a fifth of the scale to faces 1
        ' and 3. The height adds the same text width, the full scale and a fixed 1000 to faces
        ' 2 and 4.
        Me.Size = New Size(Math.Round(_LengthOfFaces1and3 + _stringwidthf1 + _scalingFactor / 5, 0), Math.Round(_LengthOfFaces2and4 + _stringwidthf1 + _scalingFactor, 0) + 1000)

    End Sub

    '####################################################################################### Converttoplan ######################################################################

    Function Converttoplan() As Double
        ' Works in radians, using half of faces 2 and 4 as the base. With a 30 degree pitch
        ' and faces of 20, the opposite side is tan(30°) × 10 ≈ 5.77. Dividing by tan again
        ' gives back the adjacent side of 10, and 10 / 10 = 1, so Atan gives 45 degrees. A
        ' zero pitch or a zero face length makes the sums 0 / 0. The result is also left in
        ' roofplanangle_degrees.
        Dim ScalingfactorAlongBuildingOpp As Double
        Dim ScalingfactorAlongBuildingAdj As Single
        Dim HippedRoofPitch_Radians As Double
        Dim Scalingfactor_Opp As Double
        Dim Scalingfactor_AlongAdj As Double
        HippedRoofPitch_Radians = _hippedRoofPitch * (Math.PI / 180)
        Scalingfactor_Opp = Math.Tan(HippedRoofPitch_Radians) * (_LengthOfFaces2and4 / 2)
        Scalingfactor_AlongAdj = Scalingfactor_Opp / Math.Tan(HippedRoofPitch_Radians)
        ScalingfactorAlongBuildingOpp = Scalingfactor_AlongAdj / (_LengthOfFaces2and4 / 2)
        Dim angel As Double = Math.Atan(ScalingfactorAlongBuildingOpp)
        roofplanangle_degrees = angel * (180 / Math.PI)
        Return roofplanangle_degrees
    End Function

    '####################################################################################### Checkbay ######################################################################

    Function CheckBay(ByVal DistanceAlongBay As Single, ByVal AlongBuildingopp As Double, ByVal Index As Integer) As Double
        ' Rounds a distance up to the next bay line. It returns the first running total at or
        ' above AlongBuildingopp, so with totals 6, 12 and 17 a distance of 8 gives 12. A
        ' distance past the last total leaves the loop, and the function returns 0.
        For i As Integer = 0 To _AlongTheBuildingarray.Length - 1
            If AlongBuildingopp <= _Accumulativetotal(i) Then
                AlongBuildingopp = _Accumulativetotal(i)
                Return AlongBuildingopp
            End If
        Next

    End Function

    ''' <summary>
    ''' Works from the far end of the building. It returns the first reversed total no greater
    ''' than the length of faces 1 and 3 minus the distance. With a length of 17, reversed
    ''' totals 17, 12 and 6 and a distance of 8, the remainder is 9, so the result is 6. If no
    ''' total fits, it returns 0.
    ''' </summary>
    Function CheckBay1(ByVal DistanceAlongBay As Single, ByVal AlongBuildingopp As Double, ByVal Index As Integer) As Double
        For l As Integer = 0 To _AlongTheBuildingarray.Length - 1
            If _LengthOfFaces1and3 - AlongBuildingopp >= _Accumulativetotal2(l) Then
                AlongBuildingopp = _Accumulativetotal2(l)
                Return AlongBuildingopp
            End If

        Next

    End Function

    '####################################################################################### Path ######################################################################

    Public Overrides Function Path() As GraphicsPath
        ' A flat roof with curved eaves gives the rectangle _p plus the polygon _pts, and a hipped roof
        ' gives the rectangle alone. Any other roof type returns an empty path.
        Dim shapePath As New GraphicsPath
        Select Case _RoofType
            Case Projects.BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                shapePath.AddRectangle(_p)
                shapePath.AddPolygon(_pts)
            Case Projects.BuildingDimensions.RoofTypes.Hipped : shapePath.AddRectangle(_p)
        End Select

        Return shapePath
    End Function
    ''' <summary>
    ''' Returns Nothing, so this graphic gives no DXF text.
    ''' </summary>
    Public Overrides Function ToDXF() As String
        Return Nothing
    End Function
End Class
