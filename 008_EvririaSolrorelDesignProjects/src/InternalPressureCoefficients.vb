Imports System.Math
Imports System.Xml.Serialization
Imports Evriria.Solrorel.Design.Projects.DynamicPressures
Imports Evriria.Solrorel.Design.Projects.BuildingDimensions

Public Class InternalPressureCoefficientFace

#Region "CTors"

    Public Sub New()
        _internalPressureCoefficientValues = New InternalPressureCoefficientValues(Me)
        Dim InternalPressureCoefficientValue As New InternalPressureCoefficientValue(_internalPressureCoefficientValues)
        _internalPressureCoefficientValues.Add(InternalPressureCoefficientValue)
    End Sub

    Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

#End Region

#Region "Variables"

    '********* external links *********
    Private _parent As Object = Nothing
    '********* internal storage *********
    Private _face As Project.Faces
    Private _internalPressureCoefficientValues As InternalPressureCoefficientValues

#End Region

#Region "CTor properties"

    '********* external links *********
    <XmlIgnore>
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    '********* internal storage *********
    Public Property Face() As Project.Faces
        Get
            Return _face
        End Get
        Set(ByVal value As Project.Faces)
            _face = value
        End Set
    End Property

    <XmlIgnore>
    Public Property InternalPressureCoefficientValues() As InternalPressureCoefficientValues
        Get
            Return _internalPressureCoefficientValues
        End Get
        Set(ByVal value As InternalPressureCoefficientValues)
            _internalPressureCoefficientValues = value
        End Set
    End Property


    '********* single value properties *********

    'Access to the single value at index 0 (if exists) of the collection.  
    'Use this ONLY if you _know_ there is FOR CERTAIN only one value.  
    'e.g. loads when orientation angle is specified.
    Public Property WorstCase_DynamicPressure_q() As Double
        Get
            Return _internalPressureCoefficientValues(0).WorstCase_DynamicPressure_q
        End Get
        Set(ByVal value As Double)
            _internalPressureCoefficientValues(0).WorstCase_DynamicPressure_q = value
        End Set
    End Property

    Public Property CalculatedDiagonalDimension_a_m() As Single
        Get
            Return _internalPressureCoefficientValues(0).CalculatedDiagonalDimension_a_m
        End Get
        Set(ByVal value As Single)
            _internalPressureCoefficientValues(0).CalculatedDiagonalDimension_a_m = value
        End Set
    End Property

    'Access to the single value at index 0 (if exists) of the collection.  
    'Use this ONLY if you _know_ there is FOR CERTAIN only one value.  
    'e.g. loads when orientation angle is specified.
    Public Property WorstCase_SizeEffectFactor_Ca() As Double
        Get
            Return _internalPressureCoefficientValues(0).WorstCase_SizeEffectFactor_Ca
        End Get
        Set(ByVal value As Double)
            _internalPressureCoefficientValues(0).WorstCase_SizeEffectFactor_Ca = value
        End Set
    End Property

    Public Property InternalCoefficientFactor_Cpi_Pressure() As Double
        Get
            Return _internalPressureCoefficientValues(0).InternalCoefficientFactor_Cpi_Pressure
        End Get
        Set(ByVal value As Double)
            _internalPressureCoefficientValues(0).InternalCoefficientFactor_Cpi_Pressure = value
        End Set
    End Property

    Public Property InternalCoefficientFactor_Cpi_Suction() As Double
        Get
            Return _internalPressureCoefficientValues(0).InternalCoefficientFactor_Cpi_Suction
        End Get
        Set(ByVal value As Double)
            _internalPressureCoefficientValues(0).InternalCoefficientFactor_Cpi_Suction = value
        End Set
    End Property

    Public ReadOnly Property InternalAppliedLoad_Pressure() As Double
        Get
            Return _internalPressureCoefficientValues(0).InternalAppliedLoad_Pressure
        End Get
    End Property

    Public ReadOnly Property InternalAppliedLoad_Suction() As Double
        Get
            Return _internalPressureCoefficientValues(0).InternalAppliedLoad_Suction
        End Get
    End Property

    Public ReadOnly Property InternalAppliedLoads() As String
        Get
            Return _internalPressureCoefficientValues(0).InternalAppliedLoads
        End Get
    End Property

#End Region

End Class

Public Class InternalPressureCoefficientFaces
    Inherits CollectionBase

#Region "CTors"

    Public Sub New()
    End Sub

    Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

#End Region

#Region "Variables"

    '********* external links *********
    Private _parent As Object = Nothing

#End Region

#Region "CTor properties"

    '********* external links *********
    <XmlIgnore>
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

#End Region

#Region "Methods for handling the collection" 'Do not edit these

    Default Public ReadOnly Property Item(ByVal index As Integer) As InternalPressureCoefficientFace
        Get
            Return MyBase.List(index)
        End Get
    End Property

    Public Function Add(ByVal value As InternalPressureCoefficientFace) As Integer
        value.Parent = Me
        Dim index As Integer = MyBase.List.Add(value)
        value.Face = index
        Return index
    End Function

    Public Sub Calculate(ByVal parentProject As Project, ByVal frameNumber As Integer) 'Call this to perform the calculation and hence set the values of the collection

        Dim internalPressureCoefficientFace As InternalPressureCoefficientFace
        Dim orientationUnknown As Boolean = parentProject.Site.BuildingOrientationUnknown
        Dim orientationAngle_degrees As Double = parentProject.Site.OrientationAngle_degrees
        Dim calculatedDiagonalDimension_a As Single = parentProject.InternalPressureCoefficients.InternalPressureCoefficientFrames(frameNumber - 1).CalculatedDiagonalDimension_a
        Dim collectionEmpty As Boolean = Count = 0
        For face As Project.Faces = Project.Faces.Face1 To Project.Faces.Face4 'iterate faces in order
            If collectionEmpty Then
                internalPressureCoefficientFace = New InternalPressureCoefficientFace
                Add(internalPressureCoefficientFace)
            Else
                internalPressureCoefficientFace = Item(face) 'get existing values (trust indices are set up already)
            End If
            With internalPressureCoefficientFace
                .WorstCase_DynamicPressure_q = WorstCase_DynamicPressure_q(parentProject, orientationUnknown, orientationAngle_degrees, face)
                .CalculatedDiagonalDimension_a_m = calculatedDiagonalDimension_a
                .WorstCase_SizeEffectFactor_Ca = WorstCase_SizeEffectFactor_Ca(parentProject, orientationUnknown, orientationAngle_degrees, face, calculatedDiagonalDimension_a)
            End With
        Next

    End Sub

#End Region

#Region "Methods for calculations"

    Private ReadOnly Property WorstCase_DynamicPressure_q(ByVal parentProject As Project, ByVal orientationUnknown As Boolean, ByVal orientationAngle_degrees As Double, ByVal face As Project.Faces) As Double
        Get
            Dim v0, v As Double
            Dim worstV As Double = 0#
            Dim worstq As Double = 0#
            Dim worstCa As Double
            If orientationUnknown Then
                With parentProject.DynamicPressures
                    For Each dynamicPressureWindDirection As DynamicPressureWindDirection In .RoofDynamicPressureWindDirections
                        With dynamicPressureWindDirection
                            v0 = .DynamicPressure_q
                            v = v0 * .SizeEffectFactor_Ca
                            If v > worstV Then
                                worstV = v
                                worstq = v0
                            End If
                        End With
                    Next
                End With
            Else

                Dim normal_degrees As Double = AngleNormalToFace_degrees(orientationAngle_degrees, face)
                Dim lowerAngle_degrees As Double = normal_degrees - 45
                Dim lowerIntAngle_degrees As Integer
                If lowerAngle_degrees Mod 30 = 0 Then
                    lowerIntAngle_degrees = lowerAngle_degrees
                Else
                    lowerIntAngle_degrees = lowerAngle_degrees + (30 - _
                        AngleToPositive_degrees(lowerAngle_degrees) Mod 30)
                End If
                Dim loIndex As Integer = AngleToIndex(lowerIntAngle_degrees)
                Dim higherAngle_degrees As Double = normal_degrees + 45
                Dim higherIntAngle_degrees As Integer = higherAngle_degrees + (30 - _
                    AngleToPositive_degrees(higherAngle_degrees) Mod 30) - 30
                Dim hiIndex As Integer = AngleToIndex(higherIntAngle_degrees)
                With parentProject.DynamicPressures
                    For angle_degrees As Integer = lowerIntAngle_degrees To higherIntAngle_degrees Step 30
                        With .RoofDynamicPressureWindDirections(AngleToIndex(angle_degrees))
                            v0 = .DynamicPressure_q
                            v = v0 * .SizeEffectFactor_Ca
                            If v > worstV Then
                                worstV = v
                                worstq = v0
                            End If
                        End With
                    Next

                    If lowerAngle_degrees Mod 30 <> 0 Then
                        Dim intermediateIndex As Integer = (12 + (loIndex - 1)) Mod 12
                        Dim index As Integer = loIndex
                        Dim intermediateAngle_degrees As Integer = IndexToAngle_degrees(intermediateIndex)
                        Dim angle_degrees As Integer = IndexToAngle_degrees(index)
                        v0 = ValueForIntermediateAngle(intermediateAngle_degrees, angle_degrees, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).DynamicPressure_q, _
                                                       .RoofDynamicPressureWindDirections(index).DynamicPressure_q, _
                                                       lowerAngle_degrees)
                        worstCa = ValueForIntermediateAngle(intermediateAngle_degrees, angle_degrees, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).SizeEffectFactor_Ca, _
                                                       .RoofDynamicPressureWindDirections(index).SizeEffectFactor_Ca, _
                                                       lowerAngle_degrees)
                        v = v0 * worstCa
                        If v > worstV Then
                            worstV = v
                            worstq = v0
                        End If
                    End If

                    If lowerAngle_degrees Mod 30 <> 0 Then
                        Dim index As Integer = hiIndex
                        Dim intermediateIndex As Integer = (12 + (hiIndex + 1)) Mod 12
                        Dim angle_degrees As Integer = IndexToAngle_degrees(index)
                        Dim intermediateAngle_degrees As Integer = IndexToAngle_degrees(intermediateIndex)
                        v0 = ValueForIntermediateAngle(angle_degrees, intermediateAngle_degrees, _
                                                       .RoofDynamicPressureWindDirections(index).DynamicPressure_q, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).DynamicPressure_q, _
                                                       higherAngle_degrees)
                        worstCa = ValueForIntermediateAngle(angle_degrees, intermediateAngle_degrees, _
                                                       .RoofDynamicPressureWindDirections(index).SizeEffectFactor_Ca, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).SizeEffectFactor_Ca, _
                                                       higherAngle_degrees)
                        v = v0 * worstCa
                        If v > worstV Then
                            worstV = v
                            worstq = v0
                        End If
                    End If

                End With

            End If
            Return worstq
        End Get
    End Property

    Private ReadOnly Property WorstCase_SizeEffectFactor_Ca(ByVal parentProject As Project, ByVal orientationUnknown As Boolean, ByVal orientationAngle_degrees As Double, ByVal face As Project.Faces, ByVal calculatedDiagonalDimension_a_m As Single) As Double
        Get
            Dim v0, v As Double
            Dim worstV As Double = 0#
            Dim worstCa As Double = 0#
            Dim ca As Double
            If orientationUnknown Then
                With parentProject.DynamicPressures
                    For Each dynamicPressureWindDirection As DynamicPressureWindDirection In .RoofDynamicPressureWindDirections
                        With dynamicPressureWindDirection
                            ca = .SizeEffectFactor_Ca(calculatedDiagonalDimension_a_m)
                            v0 = .DynamicPressure_q
                            v = v0 * ca
                            If v > worstV Then
                                worstV = v
                                worstCa = ca
                            End If
                        End With
                    Next
                End With
            Else

                Dim normal_degrees As Double = AngleNormalToFace_degrees(orientationAngle_degrees, face)
                Dim lowerAngle_degrees As Double = normal_degrees - 45
                Dim lowerIntAngle_degrees As Integer
                If lowerAngle_degrees Mod 30 = 0 Then
                    lowerIntAngle_degrees = lowerAngle_degrees
                Else
                    lowerIntAngle_degrees = lowerAngle_degrees + (30 - _
                        AngleToPositive_degrees(lowerAngle_degrees) Mod 30)
                End If
                Dim loIndex As Integer = AngleToIndex(lowerIntAngle_degrees)
                Dim higherAngle_degrees As Double = normal_degrees + 45
                Dim higherIntAngle_degrees As Integer = higherAngle_degrees + (30 - _
                    AngleToPositive_degrees(higherAngle_degrees) Mod 30) - 30
                Dim hiIndex As Integer = AngleToIndex(higherIntAngle_degrees)
                With parentProject.DynamicPressures
                    For angle_degrees As Integer = lowerIntAngle_degrees To higherIntAngle_degrees Step 30
                        With .RoofDynamicPressureWindDirections(AngleToIndex(angle_degrees))
                            ca = .SizeEffectFactor_Ca(calculatedDiagonalDimension_a_m)
                            v0 = .DynamicPressure_q
                            v = v0 * ca
                            If v > worstV Then
                                worstV = v
                                worstCa = ca
                            End If
                        End With
                    Next

                    If lowerAngle_degrees Mod 30 <> 0 Then
                        Dim intermediateIndex As Integer = (12 + (loIndex - 1)) Mod 12
                        Dim index As Integer = loIndex
                        Dim intermediateAngle_degrees As Integer = IndexToAngle_degrees(intermediateIndex)
                        Dim angle_degrees As Integer = IndexToAngle_degrees(index)
                        v0 = ValueForIntermediateAngle(intermediateAngle_degrees, angle_degrees, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).DynamicPressure_q, _
                                                       .RoofDynamicPressureWindDirections(index).DynamicPressure_q, _
                                                       lowerAngle_degrees)
                        ca = ValueForIntermediateAngle(intermediateAngle_degrees, angle_degrees, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).SizeEffectFactor_Ca(calculatedDiagonalDimension_a_m), _
                                                       .RoofDynamicPressureWindDirections(index).SizeEffectFactor_Ca(calculatedDiagonalDimension_a_m), _
                                                       lowerAngle_degrees)
                        v = v0 * ca
                        If v > worstV Then
                            worstV = v
                            worstCa = ca
                        End If
                    End If

                    If lowerAngle_degrees Mod 30 <> 0 Then
                        Dim index As Integer = hiIndex
                        Dim intermediateIndex As Integer = (12 + (hiIndex + 1)) Mod 12
                        Dim angle_degrees As Integer = IndexToAngle_degrees(index)
                        Dim intermediateAngle_degrees As Integer = IndexToAngle_degrees(intermediateIndex)
                        v0 = ValueForIntermediateAngle(angle_degrees, intermediateAngle_degrees, _
                                                       .RoofDynamicPressureWindDirections(index).DynamicPressure_q, _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).DynamicPressure_q, _
                                                       higherAngle_degrees)
                        ca = ValueForIntermediateAngle(angle_degrees, intermediateAngle_degrees, _
                                                       .RoofDynamicPressureWindDirections(index).SizeEffectFactor_Ca(calculatedDiagonalDimension_a_m), _
                                                       .RoofDynamicPressureWindDirections(intermediateIndex).SizeEffectFactor_Ca(calculatedDiagonalDimension_a_m), _
                                                       higherAngle_degrees)
                        v = v0 * ca
                        If v > worstV Then
                            worstV = v
                            worstCa = ca
                        End If
                    End If

                End With

            End If
            Return worstCa
        End Get
    End Property

#End Region

#Region "Compass direction based methods" 'responsibility for providing these falls to the collection because interpolation requires access to all values

    Public Function ValueForIntermediateAngle(ByVal angleLowerThanTarget_degrees As Double, ByVal angleHigherThanTarget_degrees As Double, ByVal valueLowerThanTarget As Double, ByVal valueHigherThanTarget As Double, ByVal targetAngle_degrees As Double) As Double
        If (angleHigherThanTarget_degrees < angleLowerThanTarget_degrees) Then angleHigherThanTarget_degrees += 360 'circular filing in degrees of a clock face
        If (targetAngle_degrees > angleHigherThanTarget_degrees) Then targetAngle_degrees -= 360
        If (targetAngle_degrees < angleLowerThanTarget_degrees) Then targetAngle_degrees += 360

        Return (valueLowerThanTarget - valueHigherThanTarget) _
               / (angleLowerThanTarget_degrees - angleHigherThanTarget_degrees) _
               * (targetAngle_degrees - angleLowerThanTarget_degrees) + valueLowerThanTarget

    End Function

    Private Function AngleToIndex(ByVal angle_degrees As Double) As Integer
        Return CInt(Int((AngleToPositive_degrees(angle_degrees) + 15) / 30)) Mod 12
    End Function

    Public Function IndexToAngle_degrees(ByVal index As Integer) As Double
        Return (index * 30) Mod 360 'nominal, not necessarily positive
    End Function

    Private Function AngleToPositive_degrees(ByVal angle_degrees As Double) As Double
        Return 360 + angle_degrees Mod 360
    End Function

    Private Function AngleNormalToFace_degrees(ByVal orientationAngle_degrees As Double, ByVal face As Project.Faces) As Double
        Dim angle_degrees As Double
        Select Case face
            Case Project.Faces.Face1
                angle_degrees = orientationAngle_degrees + 270
            Case Project.Faces.Face2
                angle_degrees = orientationAngle_degrees + 0
            Case Project.Faces.Face3
                angle_degrees = orientationAngle_degrees + 90
            Case Project.Faces.Face4
                angle_degrees = orientationAngle_degrees + 180
        End Select
        Return angle_degrees Mod 360
    End Function

#End Region

End Class

Public Class InternalPressureCoefficientFrame

#Region "CTors"

    Public Sub New()
        _internalPressureCoefficientFaces = New InternalPressureCoefficientFaces(Me)
    End Sub

    Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

#End Region

#Region "Variables"

    '********* external links *********
    Private _parent As Object = Nothing
    '********* internal storage *********
    Private _frameNumber As Integer = 0
    Private _internalVolume_m3 As Double = 0.0#
    Private _enclosedBuilding_WindNormalToPermeableFace As Boolean = False
    Private _enclosedBuilding_WindNormalToImpermeableFace As Boolean = False
    Private _enclosedBuilding_FourWallsEquallyPermeable As Boolean = False
    Private _enclosedBuilding_GeneralCase As Boolean = False
    Private _enclosedBuilding_NoPositiveInternalPressure As Boolean = False
    Private _internalPressureCoefficientFaces As InternalPressureCoefficientFaces

#End Region

#Region "CTor properties"

    '********* external links *********
    <XmlIgnore>
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    '********* internal storage *********
    Public Property FrameNumber() As Integer
        Get
            Return _frameNumber
        End Get
        Set(ByVal value As Integer)
            _frameNumber = value
        End Set
    End Property

    Public Property InternalVolume_m3() As Double
        Get
            Return _internalVolume_m3
        End Get
        Set(ByVal value As Double)
            _internalVolume_m3 = value
            If _parent IsNot Nothing Then
                'Calculations perfomed on assigning internalVolume_m3
                Dim parentFrame As InternalPressureCoefficientFrames = _parent
                Dim parentCoefficients As InternalPressureCoefficients = parentFrame.Parent
                Dim parentProject As Project = parentCoefficients.Parent
                _internalPressureCoefficientFaces.Calculate(parentProject, _frameNumber)
            End If
        End Set
    End Property

    Public ReadOnly Property CalculatedDiagonalDimension_a() As Single
        Get
            Dim value As Single = 0.0#
            If _internalVolume_m3 < 0 Then
                value = 0.0#
            Else
                value = 10 * CubeRoot(_internalVolume_m3)
            End If
            Return value
        End Get
    End Property

    Public Property EnclosedBuilding_WindNormalToPermeableFace() As Boolean
        Get
            'Cycle through the faces
            Dim windNormalToPermeableFace As Boolean = _enclosedBuilding_WindNormalToPermeableFace
            For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                With InternalPressureCoefficientFace
                    If Not (Format(.InternalCoefficientFactor_Cpi_Pressure, "0.000") = "0.200") Or _
                        Not (Format(.InternalCoefficientFactor_Cpi_Suction, "0.000") = "0.000") Then
                        windNormalToPermeableFace = False
                        Exit For
                    End If
                End With
            Next
            Return windNormalToPermeableFace
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EnclosedBuilding_WindNormalToPermeableFace Then
                'Calculations perfomed on assigning EnclosedBuilding_WindNormalToPermeableFace
                _enclosedBuilding_WindNormalToPermeableFace = Value
                If Value Then
                    'Cycle through the faces
                    For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                        With InternalPressureCoefficientFace
                            .InternalCoefficientFactor_Cpi_Pressure = 0.2
                            .InternalCoefficientFactor_Cpi_Suction = 0.0
                        End With
                    Next
                End If
            End If
        End Set
    End Property

    Public Property EnclosedBuilding_WindNormalToImpermeableFace() As Boolean
        Get
            'Cycle through the faces
            Dim windNormalToImpermeableFace As Boolean = _enclosedBuilding_WindNormalToImpermeableFace
            For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                With InternalPressureCoefficientFace
                    If Not (Format(.InternalCoefficientFactor_Cpi_Pressure, "0.000") = "0.000") Or _
                        Not (Format(.InternalCoefficientFactor_Cpi_Suction, "0.000") = "0.300") Then
                        windNormalToImpermeableFace = False
                        Exit For
                    End If
                End With
            Next
            Return windNormalToImpermeableFace
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EnclosedBuilding_WindNormalToImpermeableFace Then
                'Calculations perfomed on assigning EnclosedBuilding_WindNormalToImpermeableFace
                _enclosedBuilding_WindNormalToImpermeableFace = Value
                If Value Then
                    _enclosedBuilding_FourWallsEquallyPermeable = False
                    _enclosedBuilding_NoPositiveInternalPressure = False
                    'Cycle through the faces
                    For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                        With InternalPressureCoefficientFace
                            .InternalCoefficientFactor_Cpi_Pressure = 0.0
                            .InternalCoefficientFactor_Cpi_Suction = 0.3
                        End With
                    Next
                End If
            End If
        End Set
    End Property

    Public Property EnclosedBuilding_FourWallsEquallyPermeable() As Boolean
        Get
            'Cycle through the faces
            Dim fourWallsEquallyPermeable As Boolean = _enclosedBuilding_FourWallsEquallyPermeable
            For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                With InternalPressureCoefficientFace
                    If Not (Format(.InternalCoefficientFactor_Cpi_Pressure, "0.000") = "0.000") Or _
                        Not (Format(.InternalCoefficientFactor_Cpi_Suction, "0.000") = "0.300") Then
                        fourWallsEquallyPermeable = False
                        Exit For
                    End If
                End With
            Next
            Return fourWallsEquallyPermeable
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EnclosedBuilding_FourWallsEquallyPermeable Then
                'Calculations perfomed on assigning EnclosedBuilding_FourWallsEquallyPermeable
                _enclosedBuilding_FourWallsEquallyPermeable = Value
                If Value Then
                    _enclosedBuilding_WindNormalToImpermeableFace = False
                    _enclosedBuilding_NoPositiveInternalPressure = False
                    'Cycle through the faces
                    For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                        With InternalPressureCoefficientFace
                            .InternalCoefficientFactor_Cpi_Pressure = 0.0
                            .InternalCoefficientFactor_Cpi_Suction = 0.3
                        End With
                    Next
                End If
            End If
        End Set
    End Property

    Public Property EnclosedBuilding_GeneralCase() As Boolean
        Get
            'Cycle through the faces
            Dim generalCase As Boolean = _enclosedBuilding_GeneralCase
            For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                With InternalPressureCoefficientFace
                    If Not (Format(.InternalCoefficientFactor_Cpi_Pressure, "0.000") = "0.200") Or _
                        Not (Format(.InternalCoefficientFactor_Cpi_Suction, "0.000") = "0.300") Then
                        generalCase = False
                        Exit For
                    End If
                End With
            Next
            Return generalCase
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EnclosedBuilding_GeneralCase Then
                'Calculations perfomed on assigning EnclosedBuilding_GeneralCase
                _enclosedBuilding_GeneralCase = Value
                If Value Then
                    'Cycle through the faces
                    For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                        With InternalPressureCoefficientFace
                            .InternalCoefficientFactor_Cpi_Pressure = 0.2
                            .InternalCoefficientFactor_Cpi_Suction = 0.3
                        End With
                    Next
                End If
            End If
        End Set
    End Property

    Public Property EnclosedBuilding_NoPositiveInternalPressure() As Boolean
        Get
            'Cycle through the faces
            Dim noPositiveInternalPressure As Boolean = _enclosedBuilding_NoPositiveInternalPressure
            For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                With InternalPressureCoefficientFace
                    If Not (Format(.InternalCoefficientFactor_Cpi_Pressure, "0.000") = "0.000") Or _
                        Not (Format(.InternalCoefficientFactor_Cpi_Suction, "0.000") = "0.300") Then
                        noPositiveInternalPressure = False
                        Exit For
                    End If
                End With
            Next
            Return noPositiveInternalPressure
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EnclosedBuilding_NoPositiveInternalPressure Then
                'Calculations perfomed on assigning EnclosedBuilding_NoPositiveInternalPressure
                _enclosedBuilding_NoPositiveInternalPressure = Value
                If Value Then
                    _enclosedBuilding_WindNormalToImpermeableFace = False
                    _enclosedBuilding_FourWallsEquallyPermeable = False
                    'Cycle through the faces
                    For Each InternalPressureCoefficientFace As InternalPressureCoefficientFace In _internalPressureCoefficientFaces
                        With InternalPressureCoefficientFace
                            .InternalCoefficientFactor_Cpi_Pressure = 0.0
                            .InternalCoefficientFactor_Cpi_Suction = 0.3
                        End With
                    Next
                End If
            End If
        End Set
    End Property

    Public Property InternalPressureCoefficientFaces() As InternalPressureCoefficientFaces
        Get
            Return _internalPressureCoefficientFaces
        End Get
        Set(ByVal value As InternalPressureCoefficientFaces)
            _internalPressureCoefficientFaces = value
        End Set
    End Property

#End Region

#Region "Methods"

    Private Function CubeRoot(ByVal value As Double) As Double
        Return value ^ (1 / 3)
    End Function

#End Region

#Region "Methods for calculations"

    Public Sub Calculate(ByVal parentProject As Project) 'Call this to perform the calculation and hence set the values of the collection

        'First update the calculated internal volume parameter
        Dim buildingDimensionsFrame As BuildingDimensionsFrame = parentProject.BuildingDimensions.BuildingDimensionsFrames(_frameNumber - 1)
        Dim numberOfFrames As Integer = parentProject.BuildingDimensions.NumberOfFrames
        Dim internalVolume_m3 As Double = 0#
        With buildingDimensionsFrame
            Select Case .TypeOfStructure
                Case BuildingDimensions.StructureTypes.EnclosedBuilding
                    internalVolume_m3 = .InternalVolumeOfBuilding_m3 / numberOfFrames
                Case BuildingDimensions.StructureTypes.OpenBuilding
                    internalVolume_m3 = .InternalVolumeOfBuilding_m3
            End Select
        End With
        _internalVolume_m3 = internalVolume_m3

        'Second, check that we're not going to overwrite existing calculations
        Dim emptyCollection As Boolean = (_internalPressureCoefficientFaces.Count = 0)
        _internalPressureCoefficientFaces.Calculate(parentProject, _frameNumber)

        If emptyCollection Then EnclosedBuilding_GeneralCase = True 'set to a valid default
    End Sub

#End Region

End Class

Public Class InternalPressureCoefficientFrames
    Inherits CollectionBase

#Region "CTors"

    Public Sub New()
    End Sub

    Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

#End Region

#Region "Variables"

    '********* external links *********
    Private _parent As Object = Nothing

#End Region

#Region "CTor properties"

    '********* external links *********
    <XmlIgnore>
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

#End Region

#Region "Methods for handling the collection" 'Do not edit these

    Default Public ReadOnly Property Item(ByVal index As Integer) As InternalPressureCoefficientFrame
        Get
            Return MyBase.List(index)
        End Get
    End Property

    Public Function Add(ByVal value As InternalPressureCoefficientFrame) As Integer
        value.Parent = Me
        Dim index As Integer = MyBase.List.Add(value)
        value.FrameNumber = index + 1
        Return index
    End Function

    Public Sub Calculate(ByVal parentProject As Project) 'Call this to perform the calculation and hence set the values of the collection

        If Count <> parentProject.BuildingDimensions.BuildingDimensionsFrames.Count Then
            Clear()
            For Each buildingDimensionsFrame As BuildingDimensionsFrame In parentProject.BuildingDimensions.BuildingDimensionsFrames
                Dim InternalPressureCoefficientFrame As New InternalPressureCoefficientFrame(Me)
                Add(InternalPressureCoefficientFrame)
                InternalPressureCoefficientFrame.Calculate(parentProject)
            Next
        Else
            For Each buildingDimensionsFrame As BuildingDimensionsFrame In parentProject.BuildingDimensions.BuildingDimensionsFrames
                Me(buildingDimensionsFrame.Index).Calculate(parentProject)
            Next
        End If

    End Sub

#End Region

End Class

Public Class InternalPressureCoefficients

#Region "CTors"

    Public Sub New()
        _internalPressureCoefficientFrames = New InternalPressureCoefficientFrames(Me)
    End Sub

    Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

#End Region

#Region "Variables"

    '********* external links *********
    Private _parent As Object = Nothing
    '********* internal storage *********
    Private _internalPressureCoefficientFrames As InternalPressureCoefficientFrames

#End Region

#Region "CTor properties"

    '********* external links *********
    <XmlIgnore>
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    '********* internal storage *********
    Public Property InternalPressureCoefficientFrames() As InternalPressureCoefficientFrames
        Get
            Return _internalPressureCoefficientFrames
        End Get
        Set(ByVal value As InternalPressureCoefficientFrames)
            _internalPressureCoefficientFrames = value
        End Set
    End Property

#End Region

#Region "Methods for calculations"

    Public Sub Calculate() 'Call this to perform the calculation and hence set the values of the collection
        Dim parentProject As Project = _parent
        _internalPressureCoefficientFrames.Calculate(parentProject)
    End Sub

#End Region

End Class
