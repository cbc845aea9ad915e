''' <summary>
''' The drawing entities of a gear outline (GearDrawEntities, XmlGeometryLoad). Angles are in
''' radians; Rotate2D turns about the origin, Mirror2D mirrors on the x axis, Inversion2D runs the
''' entity the other way round; each returns a new entity.
''' </summary>
Class GearArc
    Public CenterPoint As Point3d
    Public Radius As Double
    Public StartAngle As Double
    Public EndAngle As Double
    ''' <summary>True: the arc runs clockwise from StartAngle to EndAngle, else counter-clockwise.</summary>
    Public Clockwise As Boolean

    Public Sub New(centerPoint As Point3d, radius As Double, startAngle As Double, endAngle As Double, clockwise As Boolean)
        Me.CenterPoint = centerPoint : Me.Radius = radius
        Me.StartAngle = startAngle : Me.EndAngle = endAngle : Me.Clockwise = clockwise
    End Sub

    Private Function PointAt(angle As Double) As Point3d
        Return New Point3d(CenterPoint.x + Radius * Math.Cos(angle), CenterPoint.y + Radius * Math.Sin(angle), CenterPoint.z)
    End Function

    Public ReadOnly Property StartPoint As Point3d
        Get
            Return PointAt(StartAngle)
        End Get
    End Property

    Public ReadOnly Property EndPoint As Point3d
        Get
            Return PointAt(EndAngle)
        End Get
    End Property

    ''' <summary>The swept angle in the arc's own direction, 0 to under 2 pi.</summary>
    Public ReadOnly Property SweepAngle As Double
        Get
            Dim d As Double = If(Clockwise, StartAngle - EndAngle, EndAngle - StartAngle)
            d = d Mod (2 * Math.PI)
            If d < 0 Then d += 2 * Math.PI
            Return d
        End Get
    End Property

    ''' <summary>Start point of the contour curve (KK) sent to the CAD host.</summary>
    Public ReadOnly Property KKStartPoint As Point3d
        Get
            Return StartPoint
        End Get
    End Property

    ''' <summary>End point of the contour curve (KK) sent to the CAD host.</summary>
    Public ReadOnly Property KKEndPoint As Point3d
        Get
            Return EndPoint
        End Get
    End Property

    Public Function Rotate2D(angle As Double) As GearArc
        Return New GearArc(CenterPoint.Rotate2D(angle), Radius, StartAngle + angle, EndAngle + angle, Clockwise)
    End Function

    Public Function Mirror2D() As GearArc
        Return New GearArc(CenterPoint.Mirror2D(), Radius, -StartAngle, -EndAngle, Not Clockwise)
    End Function

    Public Function Inversion2D() As GearArc
        Return New GearArc(copyPoint(CenterPoint), Radius, EndAngle, StartAngle, Not Clockwise)
    End Function

    Public Function copy() As GearArc
        Return New GearArc(copyPoint(CenterPoint), Radius, StartAngle, EndAngle, Clockwise)
    End Function

    Public Function Clone() As GearArc
        Return copy()
    End Function

    Friend Shared Function copyPoint(p As Point3d) As Point3d
        Return New Point3d(p.x, p.y, p.z)
    End Function
End Class

Class GearCircle
    Public CenterPoint As Point3d
    Public Radius As Double

    Public Sub New(centerPoint As Point3d, radius As Double)
        Me.CenterPoint = centerPoint : Me.Radius = radius
    End Sub

    Public Function Rotate2D(angle As Double) As GearCircle
        Return New GearCircle(CenterPoint.Rotate2D(angle), Radius)
    End Function

    Public Function Mirror2D() As GearCircle
        Return New GearCircle(CenterPoint.Mirror2D(), Radius)
    End Function

    Public Function Inversion2D() As GearCircle
        Return copy()
    End Function

    Public Function copy() As GearCircle
        Return New GearCircle(GearArc.copyPoint(CenterPoint), Radius)
    End Function

    Public Function Clone() As GearCircle
        Return copy()
    End Function
End Class

Class GearLine
    Public StartPoint As Point3d
    Public EndPoint As Point3d

    Public Sub New(startPoint As Point3d, endPoint As Point3d)
        Me.StartPoint = startPoint : Me.EndPoint = endPoint
    End Sub

    Public Function Rotate2D(angle As Double) As GearLine
        Return New GearLine(StartPoint.Rotate2D(angle), EndPoint.Rotate2D(angle))
    End Function

    Public Function Mirror2D() As GearLine
        Return New GearLine(StartPoint.Mirror2D(), EndPoint.Mirror2D())
    End Function

    Public Function Inversion2D() As GearLine
        Return New GearLine(GearArc.copyPoint(EndPoint), GearArc.copyPoint(StartPoint))
    End Function

    Public Function copy() As GearLine
        Return New GearLine(GearArc.copyPoint(StartPoint), GearArc.copyPoint(EndPoint))
    End Function

    Public Function Clone() As GearLine
        Return copy()
    End Function
End Class

''' <summary>A polyline through the points of PVList.</summary>
Class GearLines
    Public PVList As List(Of Point3d_Vector3d)

    ''' <summary>Keeps the list object it is given.</summary>
    Public Sub New(pvList As List(Of Point3d_Vector3d))
        Me.PVList = pvList
    End Sub

    Public Function Rotate2D(angle As Double) As GearLines
        Return New GearLines(PVList.ConvertAll(Function(pv) pv.Rotate2D(angle)))
    End Function

    Public Function Mirror2D() As GearLines
        Return New GearLines(PVList.ConvertAll(Function(pv) pv.Mirror2D()))
    End Function

    Public Function Inversion2D() As GearLines
        Dim l As List(Of Point3d_Vector3d) = PVList.ConvertAll(Function(pv) pv.Inversion2D())
        l.Reverse()
        Return New GearLines(l)
    End Function

    Public Function copy() As GearLines
        Return New GearLines(PVList.ConvertAll(Function(pv) pv.copy()))
    End Function

    Public Function Clone() As GearLines
        Return copy()
    End Function
End Class

''' <summary>
''' An involute flank as points with tangents (PVList). StartTangente and EndTangente are the
''' tangent directions at its ends: for the flank as calculated, from the base circle on the x axis,
''' they equal the involute's roll angles.
''' </summary>
Class GearEvolute
    Public PVList As List(Of Point3d_Vector3d)
    Public StartTangente As Double
    Public EndTangente As Double

    ''' <summary>Keeps the list object it is given.</summary>
    Public Sub New(pvList As List(Of Point3d_Vector3d), startTangente As Double, endTangente As Double)
        Me.PVList = pvList : Me.StartTangente = startTangente : Me.EndTangente = endTangente
    End Sub

    Public Function Rotate2D(angle As Double) As GearEvolute
        Return New GearEvolute(PVList.ConvertAll(Function(pv) pv.Rotate2D(angle)), StartTangente + angle, EndTangente + angle)
    End Function

    Public Function Mirror2D() As GearEvolute
        Return New GearEvolute(PVList.ConvertAll(Function(pv) pv.Mirror2D()), -StartTangente, -EndTangente)
    End Function

    Public Function Inversion2D() As GearEvolute
        Dim l As List(Of Point3d_Vector3d) = PVList.ConvertAll(Function(pv) pv.Inversion2D())
        l.Reverse()
        Return New GearEvolute(l, EndTangente + Math.PI, StartTangente + Math.PI)
    End Function

    Public Function copy() As GearEvolute
        Return New GearEvolute(PVList.ConvertAll(Function(pv) pv.copy()), StartTangente, EndTangente)
    End Function

    Public Function Clone() As GearEvolute
        Return copy()
    End Function
End Class
