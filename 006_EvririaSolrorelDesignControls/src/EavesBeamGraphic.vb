Imports Evriria.Drawing

''' <summary>
''' Holds the bend and panel measurements of a lipped, indented eaves beam section in millimetres,
''' which derived classes turn into a GraphicsPath, and two of the setters also keep the base m_size
''' in step.
''' </summary>
Public MustInherit Class EavesBeamGraphic
    Inherits ShapeGraphic

    Protected m_sectionDepth_mm As Single

    ''' <summary>
    ''' Wall thickness; the inner outline is offset from the outer outline by this amount on every
    ''' face.
    ''' </summary>
    Protected m_thickness_mm As Single

    Protected m_topFlangeWidth_mm As Single

    ''' <summary>
    ''' Lip height is measured down from the outer top face to the end of the lip, and Path draws
    ''' only the part below the outer bend as a straight line.
    ''' </summary>
    Protected m_topFlangeLipHeight_mm As Single

    Protected m_bottomFlangeWidth_mm As Single

    Protected m_bottomFlangeLipHeight_mm As Single

    Protected m_webHeight_mm As Single

    Protected m_webCentre_mm As Single

    ''' <summary>
    ''' Outer web run from the bottom face up to the lower indent, bend included; its straight part
    ''' is this value minus ArcRadiusOuter_mm.
    ''' </summary>
    Protected m_bottomOuterWebHeight_mm As Single

    ''' <summary>
    ''' Path subtracts the outer bend radius twice from each flange width and once from each lip and
    ''' from the lower outer web to get straight runs; for example, width 100 and radius 5 give a
    ''' straight flange of 90.
    ''' </summary>
    Protected m_arcRadiusOuter_mm As Single

    Protected m_arcRadiusInner_mm As Single

    Protected m_flangeAngle_degrees As Single

    ''' <summary>
    ''' Horizontal inset of the web between its two diagonal steps, applied equally to the inner and
    ''' outer web lines.
    ''' </summary>
    Protected m_webIndent_mm As Single

    Protected m_topOuterWebHeight_mm As Single

    ''' <summary>
    ''' Vertical rise of each diagonal step into and out of the indent; the section uses it twice,
    ''' above and below WebHeight_mm.
    ''' </summary>
    Protected m_webIndentHeight_mm As Single

    Protected m_startCoordinates_mm As Point3DR

    Protected m_endCoordinates_mm As Point3DR

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

    Public Property SectionDepth_mm() As Single
        Get
            Return m_sectionDepth_mm
        End Get
        Set(ByVal Value As Single)
            m_sectionDepth_mm = Value
            ' CInt rounds to the nearest value with ties to even, so a depth of 340.5 gives a
            ' height of 340 and 341.5 gives 342.
            m_size.Height = CInt(m_sectionDepth_mm)
        End Set
    End Property

    Public Property Thickness_mm() As Single
        Get
            Return m_thickness_mm
        End Get
        Set(ByVal Value As Single)
            m_thickness_mm = Value
        End Set
    End Property

    Public Property TopFlangeWidth_mm() As Single
        Get
            Return m_topFlangeWidth_mm
        End Get
        Set(ByVal Value As Single)
            m_topFlangeWidth_mm = Value
        End Set
    End Property

    Public Property TopFlangeLipHeight_mm() As Single
        Get
            Return m_topFlangeLipHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_topFlangeLipHeight_mm = Value
        End Set
    End Property

    Public Property BottomFlangeWidth_mm() As Single
        Get
            Return m_bottomFlangeWidth_mm
        End Get
        Set(ByVal Value As Single)
            m_bottomFlangeWidth_mm = Value
            ' Only the bottom flange sets the width, so changing TopFlangeWidth_mm leaves m_size
            ' unchanged even when the top flange is wider.
            m_size.Width = CInt(m_bottomFlangeWidth_mm)
        End Set
    End Property

    Public Property BottomFlangeLipHeight_mm() As Single
        Get
            Return m_bottomFlangeLipHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_bottomFlangeLipHeight_mm = Value
        End Set
    End Property

    Public Property WebHeight_mm() As Single
        Get
            Return m_webHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_webHeight_mm = Value
        End Set
    End Property

    Public Property WebCentre_mm() As Single
        Get
            Return m_webCentre_mm
        End Get
        Set(ByVal Value As Single)
            m_webCentre_mm = Value
        End Set
    End Property

    Public Property BottomOuterWebHeight_mm() As Single
        Get
            Return m_bottomOuterWebHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_bottomOuterWebHeight_mm = Value
        End Set
    End Property

    Public Property ArcRadiusOuter_mm() As Single
        Get
            Return m_arcRadiusOuter_mm
        End Get
        Set(ByVal Value As Single)
            m_arcRadiusOuter_mm = Value
        End Set
    End Property

    Public Property ArcRadiusInner_mm() As Single
        Get
            Return m_arcRadiusInner_mm
        End Get
        Set(ByVal Value As Single)
            m_arcRadiusInner_mm = Value
        End Set
    End Property

    Public Property FlangeAngle_degrees() As Single
        Get
            Return m_flangeAngle_degrees
        End Get
        Set(ByVal Value As Single)
            m_flangeAngle_degrees = Value
        End Set
    End Property

    Public Property WebIndent_mm() As Single
        Get
            Return m_webIndent_mm
        End Get
        Set(ByVal Value As Single)
            m_webIndent_mm = Value
        End Set
    End Property

    Public Property TopOuterWebHeight_mm() As Single
        Get
            Return m_topOuterWebHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_topOuterWebHeight_mm = Value
        End Set
    End Property

    Public Property WebIndentHeight_mm() As Single
        Get
            Return m_webIndentHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_webIndentHeight_mm = Value
        End Set
    End Property

    ''' <summary>
    ''' No setter is exposed, so the start point changes only through the protected field.
    ''' </summary>
    Public ReadOnly Property StartCoordinates_mm() As Point3DR
        Get
            Return m_startCoordinates_mm
        End Get
    End Property

    Public Property EndCoordinates_mm() As Point3DR
        Get
            Return m_endCoordinates_mm
        End Get
        Set(ByVal Value As Point3DR)
            m_endCoordinates_mm = Value
            ' Rotation is recomputed from the stored start point to the new end point each time
            ' the end is set, so the start point must already be in place.
            Rotation = Line2DF.AngleF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)
            ' The position, which Path builds from and Draw rotates about, is the start point.
            m_position = Point.Round(m_startCoordinates_mm.ToPointF())
        End Set
    End Property

End Class
