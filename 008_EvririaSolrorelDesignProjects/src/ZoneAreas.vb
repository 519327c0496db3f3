Imports System.Xml.Serialization
Imports Evriria.Solrorel.Sections
Imports Evriria.Drawing
Imports System.Drawing

''' <summary>
''' Builds and holds the plan-view rectangles of roof wind zones for one zone letter, given a roof
''' type and a wind angle. The main constructor reads the type, angle, zone letter and three
''' dimensions from a late-bound control object. It picks a starting corner on the building outline
''' and lays out one or two four-point polygons from that corner, wrapping each in a ZoneArea and
''' adding it through Add. Add stamps every ZoneArea with this collection as its Parent, while the
''' collection's own Parent is kept out of XML serialization. Flat roofs take their corner from
''' buildingDimensions; every other roof type takes it from frame.
''' </summary>
Public Class ZoneAreas
 Inherits CollectionBase


#Region " Members "
 ''' <summary>
 ''' Back-reference to whatever owns this collection, typed as Object so any owner can be stored;
 ''' the parameterless constructor leaves it Nothing.
 ''' </summary>
 Private _parent As Object
#End Region

#Region " Properties "
 ''' <summary>
 ''' XmlIgnore keeps the owner reference out of XML serialization, so serializing the collection
 ''' does not pull in the owner object. A deserialized collection therefore has Parent as Nothing
 ''' until a caller sets it.
 ''' </summary>
 <XmlIgnore()> _
 Public Property Parent() As Object
   Get
     Return _parent
   End Get
   Set(ByVal value As Object)
     _parent = value
   End Set
 End Property
#End Region

#Region " Constructors "
 ''' <summary>
 ''' XmlSerializer needs a public parameterless constructor to rebuild the collection, and the
 ''' other constructors chain here first. _parent would already be Nothing by default, so the
 ''' assignment only makes the starting state explicit.
 ''' </summary>
 Public Sub New()
   _parent = Nothing
 End Sub

 ''' <summary>
 ''' Runs the parameterless constructor first and then records the owner. The zone-building
 ''' constructor chains here, so every construction path sets _parent in the same way.
 ''' </summary>
 Public Sub New(ByVal parent As Object)
   Me.New()
   Me._parent = parent
 End Sub

 ''' <summary>
 ''' Fills the collection with the zone outlines for one zone letter. breCpControl is Object, so
 ''' TypeIndex, Theta, ZoneString, Scale_b, Breadth and Depth are resolved at run time through late
 ''' binding; a control that lacks one of them fails at run time, not at compile time. The
 ''' flat-roof branch reads only buildingDimensions.OverallOrigin_mm, and every other branch reads
 ''' only frame, so the argument that is not read may be Nothing. If the type, angle or zone letter
 ''' matches no case, the collection stays empty.
 ''' </summary>
 Public Sub New(ByVal parent As Object, ByVal breCpControl As Object, ByVal frame As BuildingDimensionsFrame, ByVal buildingDimensions As BuildingDimensions)
   ' Chaining through New(parent) sets _parent before any zone is built. Add, however, sets each
   ' ZoneArea's Parent to this collection and not to that owner.
   Me.New(parent)

   ' All three control values are multiplied by 1000 and converted to Single, which puts them on
   ' the scale of the OverallOrigin_mm coordinates they are added to. InterParam sets every zone
   ' depth and length through InterParam/10, /4 and /2. Example: Scale_b = 20 gives InterParam =
   ' 20000, so those strips measure 2000, 5000 and 10000.
   Dim InterParam As Single = CSng(breCpControl.Scale_b * 1000)
   ' Height comes from the control's Breadth and Diag from its Depth. At Theta 0 and 180, Height
   ' runs along X and Diag along Y. At 90 and 270 the roles swap, with Height along Y and Diag
   ' along X.
   Dim Height As Single = CSng(breCpControl.Breadth * 1000)
   ' Diag is the full inward depth of the outline. The innermost band of each layout (D,
   ' mono-pitched C at 0 and 180, and G) runs out to it.
   Dim Diag As Single = CSng(breCpControl.Depth * 1000)

   ' A fresh ZoneArea is created before every Add, so each list entry is a distinct object even
   ' though this one variable is reused.
   Dim aZoneArea As ZoneArea

   ' Holds a frame face length, and only the duo-pitched and hipped branches use it, assigning it
   ' just before each polygon that reads it. It is unrelated to the control's Breadth, which
   ' feeds Height.
   Dim Breadth As Single
   ' The outline corner that every offset in the chosen branch is measured from. The sign of each
   ' offset depends on which corner this is, so each branch lays its zones inward from that
   ' corner.
   Dim tPt As PointF
   ' Dispatches on roof type, then Theta, then ZoneString. ZoneString selects exactly one zone
   ' group. Groups that come in pairs, such as one rectangle at each end of an edge or one per
   ' roof half, are added as two separate ZoneArea entries in the same call.
   Select Case breCpControl.TypeIndex
     ' Flat roof: bands measured inward from the windward edge. A is two end rectangles
     ' InterParam/4 long and InterParam/10 deep, and B is the strip between them. C is the band
     ' from InterParam/10 to InterParam/2 deep across the whole Height, and D is the rest out to
     ' Diag. The four Theta cases repeat this layout, each starting from a different corner.
     Case BreApps.BreCpBuildingTypes.FlatRoof
       ' Theta is compared as a number, and a flat roof handles only 0, 90, 180 and 270; any
       ' other angle leaves the collection empty.
       Select Case breCpControl.Theta
         Case 180
           ' Theta 180 starts at the corner opposite the origin, origin + (Height, Diag), so
           ' every offset here is subtracted. Zones run toward smaller X along the edge and
           ' toward smaller Y inward.
           tPt = New PointF(buildingDimensions.OverallOrigin_mm.X + Height, buildingDimensions.OverallOrigin_mm.Y + Diag)
           ' ZoneString is matched against literal zone letters; a letter not listed for this
           ' angle adds nothing.
           Select Case breCpControl.ZoneString
             ' Worked example with the origin at (0, 0), InterParam = 20000, Height = 30000 and
             ' Diag = 40000, giving tPt = (30000, 40000). The first A rectangle covers X 25000 to
             ' 30000 and Y 38000 to 40000. The second covers X 0 to 5000 over the same Y.
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 4), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 4), tPt.Y))
               End With
               ' Add stamps the ZoneArea's Parent and appends it, so A yields two entries: first
               ' the end at tPt, then the far end.
               Me.Add(aZoneArea)

               ' The second A rectangle mirrors the first at the far end of the edge. It is
               ' measured back from tPt.X - Height, so both rectangles sit InterParam/4 in from
               ' their own end.
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - Height + (InterParam / 4), tPt.Y), _
                                                   New PointF(tPt.X - Height + (InterParam / 4), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - Height, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' B fills the gap between the two A rectangles on the same InterParam/10-deep strip;
             ' in the example above it spans X 5000 to 25000. If InterParam/2 exceeds Height, B's
             ' start and end X swap order and the A rectangles overlap.
             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 4), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 4), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - Height + (InterParam / 4), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - Height + (InterParam / 4), tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' C is the band from InterParam/10 to InterParam/2 inward across the full Height.
             ' With the example numbers it covers Y 38000 down to 30000.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 2)), _
                                                   New PointF(tPt.X - Height, tPt.Y - (InterParam / 2)), _
                                                   New PointF(tPt.X - Height, tPt.Y - (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

             ' D runs from InterParam/2 inward to tPt.Y - Diag, which is the origin's Y. The A/B
             ' strip ends where C starts and C ends where D starts, so the four letters tile the
             ' outline without gaps when both Height and Diag are at least InterParam/2.
             Case "D"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 2)), _
                                                   New PointF(tPt.X, tPt.Y - Diag), _
                                                   New PointF(tPt.X - Height, tPt.Y - Diag), _
                                                   New PointF(tPt.X - Height, tPt.Y - (InterParam / 2)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Theta 270 starts at origin + (Diag, 0). The edge runs along Y from tPt.Y to tPt.Y +
         ' Height, and zones grow inward toward smaller X.
         Case 270
           tPt = New PointF(buildingDimensions.OverallOrigin_mm.X + (Diag), buildingDimensions.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             ' This is the 180 A layout turned a quarter: each rectangle is InterParam/10 in X by
             ' InterParam/4 in Y, one starting at tPt.Y and one ending at tPt.Y + Height.
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 ' Vertices go from tPt to InterParam/10 inward in X, then InterParam/4 along Y.
                 ' With InterParam = 20000 that gives a 2000 by 5000 rectangle.
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + Height - (InterParam / 4)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (InterParam / 4)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height), _
                                                   New PointF(tPt.X, tPt.Y + Height))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 ' B spans Y from InterParam/4 to Height - InterParam/4 on the same X strip. With
                 ' Height = 30000 and InterParam = 20000 that is Y 5000 to 25000 above tPt.
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 4)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (InterParam / 4)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y + Height - (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

             ' C covers X from InterParam/10 to InterParam/2 inward over the full Height. With
             ' InterParam = 20000 that is tPt.X - 2000 down to tPt.X - 10000.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + Height), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height))
               End With
               Me.Add(aZoneArea)

             Case "D"
               aZoneArea = New ZoneArea
               With aZoneArea
                 ' D runs from InterParam/2 inward to tPt.X - Diag, which is the origin's X, over
                 ' the whole Height.
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X - Diag, tPt.Y), _
                                                   New PointF(tPt.X - Diag, tPt.Y + Height), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + Height))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Theta 0 starts at the origin itself, so every offset is added: zones extend toward
         ' larger X along the edge and toward larger Y inward. This is the Theta 180 layout
         ' reflected through the outline's centre.
         Case 0
           ' tPt is the origin itself, so with OverallOrigin_mm at (0, 0) every coordinate below
           ' equals its offset.
           tPt = New PointF(buildingDimensions.OverallOrigin_mm.X, buildingDimensions.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString

             ' With the origin at (0, 0), InterParam = 20000 and Height = 30000, the A rectangles
             ' cover X 0 to 5000 and X 25000 to 30000, each over Y 0 to 2000. B then covers X
             ' 5000 to 25000 on the same strip.
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + (InterParam / 4), tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + (InterParam / 4), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + Height - (InterParam / 4), tPt.Y), _
                                                   New PointF(tPt.X + Height - (InterParam / 4), tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + Height, tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 4), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 4), tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + Height - (InterParam / 4), tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + Height - (InterParam / 4), tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' C covers Y from InterParam/10 to InterParam/2 over the full Height, which is Y
             ' 2000 to 10000 above the origin when InterParam = 20000.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 2)), _
                                                   New PointF(tPt.X + Height, tPt.Y + (InterParam / 2)), _
                                                   New PointF(tPt.X + Height, tPt.Y + (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

             ' D starts at InterParam/2 and ends at tPt.Y + Diag. With Diag = 40000 and
             ' InterParam = 20000 it covers Y 10000 to 40000.
             Case "D"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 2)), _
                                                   New PointF(tPt.X, tPt.Y + Diag), _
                                                   New PointF(tPt.X + Height, tPt.Y + Diag), _
                                                   New PointF(tPt.X + Height, tPt.Y + (InterParam / 2)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Theta 90 starts at origin + (0, Height). The edge runs down in Y from there to the
         ' origin's Y, and zones grow toward larger X.
         Case 90
           tPt = New PointF(buildingDimensions.OverallOrigin_mm.X, buildingDimensions.OverallOrigin_mm.Y + Height)
           Select Case breCpControl.ZoneString
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

               ' The second A rectangle sits at tPt.Y - Height, the origin's own Y, and extends
               ' InterParam/4 back up.
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - Height + (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height), _
                                                   New PointF(tPt.X, tPt.Y - Height))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y - Height + (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

             ' C and D grow toward larger X from the origin's X: C spans InterParam/10 to
             ' InterParam/2, and D spans from there out to Diag.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - Height), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height))
               End With
               Me.Add(aZoneArea)

             Case "D"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + Diag, tPt.Y), _
                                                   New PointF(tPt.X + Diag, tPt.Y - Height), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - Height))
               End With
               Me.Add(aZoneArea)

           End Select
       End Select
       ' Return ends the constructor once the flat-roof branch has run. An unmatched Theta or
       ' ZoneString inside it also reaches this Return, with nothing added.
       Return

     ' Mono-pitched roof. At Theta 0 and 180 the A end rectangles are InterParam/2 long, twice
     ' the flat-roof length, and there is no D, because C runs from InterParam/10 straight to the
     ' far edge. At 90 and 270 the end rectangles keep the InterParam/4 length but get separate
     ' letters AL and AU, and C and D follow the flat-roof bands.
     Case BreApps.BreCpBuildingTypes.MonoPitchedRoof
       Select Case breCpControl.Theta
         Case 180
           ' The corner and directions match the flat roof at 180, but the corner is taken from
           ' frame.OverallOrigin_mm. From here on, a frame that is Nothing throws
           ' NullReferenceException.
           tPt = New PointF(frame.OverallOrigin_mm.X + Height, frame.OverallOrigin_mm.Y + Diag)
           Select Case breCpControl.ZoneString
             ' Worked example with the origin at (0, 0), InterParam = 20000 and Height = 30000.
             ' The A rectangles are 10000 long, covering X 20000 to 30000 and X 0 to 10000, each
             ' 2000 deep. B covers X 10000 to 20000.
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - Height + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - Height, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' C reaches from InterParam/10 straight to tPt.Y - Diag. With no D zone, the A/B
             ' strip and C together cover the full Diag depth.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X, tPt.Y - Diag), _
                                                 New PointF(tPt.X - Height, tPt.Y - Diag), _
                                                 New PointF(tPt.X - Height, tPt.Y - (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Both 270 and 270.1 select this branch, as 89.9 and 90 do further down. Theta values
         ' are matched exactly, so any other angle adds nothing. ZoneString must be AL or AU
         ' here, not A; a plain A matches no case at these angles.
         Case 270, 270.1
           tPt = New PointF(frame.OverallOrigin_mm.X + (Diag), frame.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             ' AL is the rectangle at tPt.Y, the origin's Y end of the edge, and AU is the one at
             ' tPt.Y + Height. The same ends keep those letters at Theta 90, where tPt starts at
             ' the opposite end.
             Case "AL"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

             Case "AU"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + Height - (InterParam / 4)), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (InterParam / 4)), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height), _
                                                       New PointF(tPt.X, tPt.Y + Height))
               End With
               Me.Add(aZoneArea)

             ' B sits between AL and AU on the InterParam/10-wide strip, spanning Y from
             ' InterParam/4 to Height - InterParam/4. AL, B and AU together cover the full edge.
             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 4)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (InterParam / 4)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y + Height - (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

             ' C and D use the flat-roof depths here. At these angles the mono-pitched layout
             ' matches the flat-roof layout at 270 point for point, apart from the AL/AU letters
             ' and the corner taken from frame.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + Height), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height))
               End With
               Me.Add(aZoneArea)

             ' The unparenthesised tPt.X - InterParam / 2 gives the same value as tPt.X -
             ' (InterParam / 2) used elsewhere, because division binds tighter than subtraction.
             Case "D"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - InterParam / 2, tPt.Y), _
                                                   New PointF(tPt.X - Diag, tPt.Y), _
                                                   New PointF(tPt.X - Diag, tPt.Y + Height), _
                                                   New PointF(tPt.X - InterParam / 2, tPt.Y + Height))
               End With
               Me.Add(aZoneArea)

           End Select

         ' Theta 0 mirrors the 180 branch from the origin corner, with every offset added: two
         ' InterParam/2-long A rectangles, B between them, and C out to tPt.Y + Diag.
         Case 0
           tPt = New PointF(frame.OverallOrigin_mm.X, frame.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             ' With InterParam = 20000 and Height = 30000, the A rectangles cover X 0 to 10000
             ' and X 20000 to 30000 above the origin, each 2000 deep. B covers X 10000 to 20000.
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + Height - (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + Height, tPt.Y + (InterParam / 10)), _
                                                   New PointF(tPt.X + Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                 New PointF(tPt.X + (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                 New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                 New PointF(tPt.X + Height - (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' C runs from InterParam/10 to the full Diag, which is the outline's far side in Y.
             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                 New PointF(tPt.X, tPt.Y + Diag), _
                                                 New PointF(tPt.X + Height, tPt.Y + Diag), _
                                                 New PointF(tPt.X + Height, tPt.Y + (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' The corner is origin + (0, Height) and the edge runs down in Y. The first rectangle
         ' here, at tPt.Y, is therefore AU, and the one at tPt.Y - Height is AL. That is the
         ' reverse of the order at 270 but the same ends of the outline.
         Case 89.9, 90
           tPt = New PointF(frame.OverallOrigin_mm.X, frame.OverallOrigin_mm.Y + Height)
           Select Case breCpControl.ZoneString
             Case "AU"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

             Case "AL"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - Height + (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height), _
                                                   New PointF(tPt.X, tPt.Y - Height))
               End With
               Me.Add(aZoneArea)

             ' B, C and D here reproduce the flat-roof Theta 90 polygons exactly, measured from
             ' frame's corner.
             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (InterParam / 4)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (InterParam / 4)), _
                                                   New PointF(tPt.X, tPt.Y - Height + (InterParam / 4)))
               End With
               Me.Add(aZoneArea)

             Case "C"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - Height), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height))
               End With
               Me.Add(aZoneArea)

             Case "D"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                       New PointF(tPt.X + Diag, tPt.Y), _
                                                       New PointF(tPt.X + Diag, tPt.Y - Height), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y - Height))
               End With
               Me.Add(aZoneArea)

           End Select
       End Select
       ' Return ends the constructor once the mono-pitched branch has run, whether or not any
       ' zone was added.
       Return

     ' Duo-pitched roof. At Theta 0 and 180, the letters E, F and G repeat the A/B pattern along
     ' a line that sits Breadth in from the windward edge, where Breadth is one frame face
     ' length. C fills the space up to that line and G fills the rest. At 90 and 270, each zone
     ' letter gives two rectangles, one per roof half, sized by Face3Length_mm from the origin
     ' side and by Face1Length_mm from the far side.
     Case BreApps.BreCpBuildingTypes.DuoPitchedRoof
       Select Case breCpControl.Theta
         Case 180
           ' The corner and the A/B strip match the mono-pitched 180 branch, with A InterParam/2
           ' long; the duo-pitched layout starts to differ at C.
           tPt = New PointF(frame.OverallOrigin_mm.X + Height, frame.OverallOrigin_mm.Y + Diag)
           Select Case breCpControl.ZoneString
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' At 180, Breadth is frame.Face1Length_mm measured inward from tPt.Y = origin.Y +
             ' Diag, and C runs from InterParam/10 to that line. Example: Diag = 40000,
             ' Face1Length_mm = 20000 and InterParam = 20000 give C from Y 38000 down to 20000
             ' above the origin.
             Case "C"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X, tPt.Y - (Breadth)), _
                                                 New PointF(tPt.X - (Height), tPt.Y - (Breadth)), _
                                                 New PointF(tPt.X - (Height), tPt.Y - (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

             ' E repeats the A end rectangles, InterParam/2 long and InterParam/10 deep, just
             ' past the Breadth line. With the numbers above they span Y 20000 down to 18000.
             Case "E"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - Breadth), _
                                                 New PointF(tPt.X, tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth))
               End With
               Me.Add(aZoneArea)

               ' The second E rectangle sits at the far end of the edge, InterParam/2 in from
               ' tPt.X - Height, mirroring the second A rectangle.
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y - Breadth))
               End With
               Me.Add(aZoneArea)

             ' F is the strip between the two E rectangles, just as B is the strip between the A
             ' rectangles.
             Case "F"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth))
               End With
               Me.Add(aZoneArea)

             ' G spans from Breadth + InterParam/10 inward to the far edge at tPt.Y - Diag, which
             ' is Y 18000 down to 0 in the example. If Breadth + InterParam/10 exceeds Diag, the
             ' band's edges swap order.
             Case "G"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X, tPt.Y - Diag), _
                                                 New PointF(tPt.X - Height, tPt.Y - Diag), _
                                                 New PointF(tPt.X - Height, tPt.Y - Breadth - (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Theta 270 starts at origin + (Diag, 0) with the edge along Y. Each letter is built
         ' twice, first from tPt.Y using frame.Face3Length_mm and then from tPt.Y + Height using
         ' frame.Face1Length_mm. Breadth is reassigned between the two polygons, so the order of
         ' those assignments matters.
         Case 270
           tPt = New PointF(frame.OverallOrigin_mm.X + (Diag), frame.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             ' A covers half of each face length at its own end of the edge. Example: with Height
             ' = 30000, Face3Length_mm = 14000 and Face1Length_mm = 16000, the first A spans Y 0
             ' to 7000 from tPt.Y and the second spans Y 30000 down to 22000. The two halves meet
             ' in the middle only when the face lengths add up to Height, as 14000 + 16000 =
             ' 30000 does here.
             Case "A"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth / 2)), _
                                                   New PointF(tPt.X, tPt.Y + (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

               ' Breadth switches to Face1Length_mm before the second A polygon. Without this
               ' reassignment the far half would be sized by the near face.
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + Height), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth / 2)), _
                                                       New PointF(tPt.X, tPt.Y + Height - (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

             ' B takes the other half of each face length, from Breadth/2 to Breadth. With the
             ' numbers above it covers Y 7000 to 14000 and Y 22000 down to 14000, and the two
             ' meet at Y 14000.
             Case "B"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + (Breadth / 2)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth / 2)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth)), _
                                                   New PointF(tPt.X, tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + Height - (Breadth / 2)), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth / 2)), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth)), _
                                                       New PointF(tPt.X, tPt.Y + Height - (Breadth)))
               End With
               Me.Add(aZoneArea)

             ' C and D are full-face-length bands in Y, one per half, using the flat-roof X
             ' depths. C runs from InterParam/10 to InterParam/2 inward, and D runs from
             ' InterParam/2 to tPt.X - Diag.
             Case "C"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                         New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                         New PointF(tPt.X - (InterParam / 2), tPt.Y + (Breadth)), _
                                                         New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X - (InterParam / 10), tPt.Y + Height), _
                                                       New PointF(tPt.X - (InterParam / 2), tPt.Y + Height), _
                                                       New PointF(tPt.X - (InterParam / 2), tPt.Y + Height - (Breadth)), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "D"
               ' D in each half starts InterParam/2 in and runs to tPt.X - Diag. With Diag =
               ' 40000 and InterParam = 20000 each band is 30000 wide in X.
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X - InterParam / 2, tPt.Y), _
                                                       New PointF(tPt.X - Diag, tPt.Y), _
                                                       New PointF(tPt.X - Diag, tPt.Y + Breadth), _
                                                       New PointF(tPt.X - InterParam / 2, tPt.Y + Breadth))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X - InterParam / 2, tPt.Y + Height), _
                                                       New PointF(tPt.X - Diag, tPt.Y + Height), _
                                                       New PointF(tPt.X - Diag, tPt.Y + Height - Breadth), _
                                                       New PointF(tPt.X - InterParam / 2, tPt.Y + Height - Breadth))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Theta 0 starts at the origin and takes Breadth from frame.Face3Length_mm, the face on
         ' the origin side; Theta 180 instead used Face1Length_mm measured from the far side.
         Case 0
           tPt = New PointF(frame.OverallOrigin_mm.X, frame.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             ' A and B match the mono-pitched Theta 0 layout: two InterParam/2-long end
             ' rectangles and the strip between them, all InterParam/10 deep.
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                       New PointF(tPt.X, tPt.Y), _
                                                       New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                       New PointF(tPt.X + Height - (InterParam / 2), tPt.Y), _
                                                       New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                     New PointF(tPt.X + (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                     New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                     New PointF(tPt.X + Height - (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' C spans from InterParam/10 to Breadth above the origin, and E, F and G below start
             ' at that same Breadth. Example: Face3Length_mm = 20000 and InterParam = 20000 give
             ' C at Y 2000 to 20000, E and F at Y 20000 to 22000, and G from Y 22000 to Diag.
             Case "C"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X, tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X + (Height), tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X + (Height), tPt.Y + (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

             Case "E"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "F"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + InterParam / 2, tPt.Y + Breadth), _
                                                       New PointF(tPt.X + InterParam / 2, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height - InterParam / 2, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height - InterParam / 2, tPt.Y + Breadth))
               End With
               Me.Add(aZoneArea)

             Case "G"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X, tPt.Y + Diag), _
                                                       New PointF(tPt.X + (Height), tPt.Y + Diag), _
                                                       New PointF(tPt.X + (Height), tPt.Y + Breadth + (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Theta 90 starts at origin + (0, Height). The first polygon of each pair uses
         ' Face1Length_mm measured down from tPt.Y, and the second uses Face3Length_mm measured
         ' up from tPt.Y - Height, the origin's Y. Face3 thus again lies on the origin side, as
         ' at 270.
         Case 90
           tPt = New PointF(frame.OverallOrigin_mm.X, frame.OverallOrigin_mm.Y + Height)
           Select Case breCpControl.ZoneString
             ' The first A takes half of Face1Length_mm down from tPt.Y. With Height = 30000 and
             ' Face1Length_mm = 16000 it covers Y 30000 down to 22000 above the origin,
             ' InterParam/10 wide in X.
             Case "A"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                     New PointF(tPt.X, tPt.Y), _
                                                     New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                     New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth / 2)), _
                                                     New PointF(tPt.X, tPt.Y - (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

               ' The paired A uses Face3Length_mm up from the origin's Y; with Face3Length_mm =
               ' 14000 it covers Y 0 to 7000.
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                       New PointF(tPt.X, tPt.Y - Height), _
                                                       New PointF(tPt.X + (InterParam / 10), tPt.Y - Height), _
                                                       New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (Breadth / 2)), _
                                                       New PointF(tPt.X, tPt.Y - Height + (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

             ' The B pairs cover Breadth/2 to Breadth of each face. With the numbers above they
             ' cover Y 22000 down to 14000 and Y 7000 up to 14000.
             Case "B"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth)), _
                                                   New PointF(tPt.X, tPt.Y - (Breadth)))
               End With
               Me.Add(aZoneArea)
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - Height + (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (Breadth)), _
                                                   New PointF(tPt.X, tPt.Y - Height + (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "C"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height) + (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Height) + (Breadth)))
               End With
               Me.Add(aZoneArea)

             ' The D pairs run from InterParam/2 to Diag in X, each spanning its own face length
             ' in Y.
             Case "D"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + (Diag), tPt.Y), _
                                                   New PointF(tPt.X + (Diag), tPt.Y - (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (Diag), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (Diag), tPt.Y - (Height) + (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height) + (Breadth)))
               End With
               Me.Add(aZoneArea)

           End Select
       End Select

       ' Return ends the constructor once the duo-pitched branch has run, whether or not any zone
       ' was added.
       Return

     ' Hipped roof. Each Theta here reuses the duo-pitched geometry of a different angle: 0
     ' matches duo-pitched 180, 90 matches 270, 180 matches 0, and 270 matches 90. The corners,
     ' face lengths and zone letters are the same as in the matching case.
     Case BreApps.BreCpBuildingTypes.HippedRoof
       Select Case breCpControl.Theta
         Case 0
           ' tRoofHipLength shifts the inner corner of each A polygon, the one on the
           ' InterParam/10 line, toward the middle of the edge. At 0 both A polygons are the same
           ' rectangles as in the duo-pitched case, and a positive value would give them a
           ' slanted side. These variables are declared inside the Theta 0 case, so the other
           ' hipped angles cannot read them.
           Dim tRoofHipLength As Single = 0
           Dim tRoofRidgeLength As Single = 0
           ' The corner is origin + (Height, Diag), the same corner duo-pitched roofs use at
           ' Theta 180, so every offset is subtracted.
           tPt = New PointF(frame.OverallOrigin_mm.X + Height, frame.OverallOrigin_mm.Y + Diag)
           Select Case breCpControl.ZoneString
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X - tRoofHipLength, tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + tRoofHipLength, tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             ' B, C, E, F and G in this branch match the duo-pitched 180 polygons point for
             ' point, with Breadth taken from Face1Length_mm.
             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "C"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - (InterParam / 10)), _
                                                 New PointF(tPt.X, tPt.Y - (Breadth)), _
                                                 New PointF(tPt.X - (Height), tPt.Y - (Breadth)), _
                                                 New PointF(tPt.X - (Height), tPt.Y - (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

             Case "E"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - Breadth), _
                                                 New PointF(tPt.X, tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height, tPt.Y - Breadth))
               End With
               Me.Add(aZoneArea)

             Case "F"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth), _
                                                 New PointF(tPt.X - (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X - Height + (InterParam / 2), tPt.Y - Breadth))
               End With
               Me.Add(aZoneArea)

             Case "G"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                 New PointF(tPt.X, tPt.Y - Breadth - (InterParam / 10)), _
                                                 New PointF(tPt.X, tPt.Y - Diag), _
                                                 New PointF(tPt.X - (Height), tPt.Y - Diag), _
                                                 New PointF(tPt.X - (Height), tPt.Y - Breadth - (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Same corner and two-half layout as the duo-pitched 270 branch: Face3Length_mm measured
         ' from tPt.Y and Face1Length_mm measured back from tPt.Y + Height, with Breadth
         ' reassigned between the two polygons of each pair.
         Case 90
           tPt = New PointF(frame.OverallOrigin_mm.X + (Diag), frame.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             Case "A"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth / 2)), _
                                                   New PointF(tPt.X, tPt.Y + (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + Height), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height), _
                                                       New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth / 2)), _
                                                       New PointF(tPt.X, tPt.Y + Height - (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

             Case "B"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + (Breadth / 2)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth / 2)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Breadth), _
                                                   New PointF(tPt.X, tPt.Y + Breadth))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y + Height - (Breadth / 2)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth / 2)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + Height - (Breadth)), _
                                                   New PointF(tPt.X, tPt.Y + Height - (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "C"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + (Breadth)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Height)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + (Height)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + (Height) - (Breadth)), _
                                                   New PointF(tPt.X - (InterParam / 10), tPt.Y + (Height) - (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "D"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X - (Diag), tPt.Y), _
                                                   New PointF(tPt.X - (Diag), tPt.Y + (Breadth)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + (Height)), _
                                                   New PointF(tPt.X - (Diag), tPt.Y + (Height)), _
                                                   New PointF(tPt.X - (Diag), tPt.Y + (Height) - (Breadth)), _
                                                   New PointF(tPt.X - (InterParam / 2), tPt.Y + (Height) - (Breadth)))
               End With
               Me.Add(aZoneArea)
           End Select
         ' Starts at the origin like duo-pitched Theta 0, taking Breadth from Face3Length_mm for
         ' C, E, F and G.
         Case 180
           tPt = New PointF(frame.OverallOrigin_mm.X, frame.OverallOrigin_mm.Y)
           Select Case breCpControl.ZoneString
             Case "A"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                       New PointF(tPt.X, tPt.Y), _
                                                       New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                       New PointF(tPt.X + Height - (InterParam / 2), tPt.Y), _
                                                       New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "B"
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                     New PointF(tPt.X + (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                     New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (InterParam / 10)), _
                                                     New PointF(tPt.X + Height - (InterParam / 2), tPt.Y))
               End With
               Me.Add(aZoneArea)

             Case "C"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + (InterParam / 10)), _
                                                       New PointF(tPt.X, tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X + (Height), tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X + (Height), tPt.Y + (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

             Case "E"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + (InterParam / 2), tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + (Breadth)), _
                                                       New PointF(tPt.X + Height - (InterParam / 2), tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height, tPt.Y + (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "F"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X + InterParam / 2, tPt.Y + Breadth), _
                                                       New PointF(tPt.X + InterParam / 2, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height - InterParam / 2, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X + Height - InterParam / 2, tPt.Y + Breadth))
               End With
               Me.Add(aZoneArea)

             Case "G"
               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF(New PointF(tPt.X, tPt.Y + Breadth + (InterParam / 10)), _
                                                       New PointF(tPt.X, tPt.Y + Diag), _
                                                       New PointF(tPt.X + (Height), tPt.Y + Diag), _
                                                       New PointF(tPt.X + (Height), tPt.Y + Breadth + (InterParam / 10)))
               End With
               Me.Add(aZoneArea)

           End Select
         ' Starts at origin + (0, Height) like duo-pitched Theta 90, pairing Face1Length_mm
         ' measured from the top with Face3Length_mm measured from the origin's Y.
         Case 270
           tPt = New PointF(frame.OverallOrigin_mm.X, frame.OverallOrigin_mm.Y + Height)
           Select Case breCpControl.ZoneString
             Case "A"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                     New PointF(tPt.X, tPt.Y), _
                                                     New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                     New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth / 2)), _
                                                     New PointF(tPt.X, tPt.Y - (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                       New PointF(tPt.X, tPt.Y - Height), _
                                                       New PointF(tPt.X + (InterParam / 10), tPt.Y - Height), _
                                                       New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (Breadth / 2)), _
                                                       New PointF(tPt.X, tPt.Y - Height + (Breadth / 2)))
               End With
               Me.Add(aZoneArea)

             Case "B"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth)), _
                                                   New PointF(tPt.X, tPt.Y - (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X, tPt.Y - Height + (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (Breadth / 2)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - Height + (Breadth)), _
                                                   New PointF(tPt.X, tPt.Y - Height + (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "C"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height) + (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 10), tPt.Y - (Height) + (Breadth)))
               End With
               Me.Add(aZoneArea)

             Case "D"
               Breadth = frame.Face1Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y), _
                                                   New PointF(tPt.X + (Diag), tPt.Y), _
                                                   New PointF(tPt.X + (Diag), tPt.Y - (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Breadth)))
               End With
               Me.Add(aZoneArea)

               Breadth = frame.Face3Length_mm
               aZoneArea = New ZoneArea
               With aZoneArea
                 .PlanPolygon = New Drawing.Polygon2DF( _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (Diag), tPt.Y - (Height)), _
                                                   New PointF(tPt.X + (Diag), tPt.Y - (Height) + (Breadth)), _
                                                   New PointF(tPt.X + (InterParam / 2), tPt.Y - (Height) + (Breadth)))
               End With
               Me.Add(aZoneArea)

           End Select
       End Select
   End Select
   ' The hipped branch has no Return of its own and ends here, as does any TypeIndex that matches
   ' no case; in that last case the collection stays empty.
   Return
 End Sub
#End Region

#Region " Collection Code "
 ''' <summary>
 ''' Typed indexer over the underlying list. An index outside 0 to Count - 1 throws
 ''' ArgumentOutOfRangeException from the list, and CType throws InvalidCastException if the entry
 ''' is not a ZoneArea.
 ''' </summary>
 Default Public ReadOnly Property Item(ByVal index As Integer) As ZoneArea
   Get
     Return CType(List(index), ZoneArea)
   End Get
 End Property

 ''' <summary>
 ''' Every zone the constructor builds passes through here. Parent is set before insertion, so a
 ''' Nothing value throws NullReferenceException and nothing is added. The return value is the new
 ''' entry's index from List.Add. Adding the same ZoneArea twice stores it twice, with both entries
 ''' pointing at this collection.
 ''' </summary>
 Public Function Add(ByVal value As ZoneArea) As Integer
   value.Parent = Me
   Return (List.Add(value))
 End Function

#End Region

End Class
