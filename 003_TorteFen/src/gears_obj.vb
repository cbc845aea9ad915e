''' <summary>
''' Holds gear geometry as public fields with no behavior: arcs kept as center, radius and angle
''' bounds, lists of point-vector pairs, a parameter set P, and four lists of drawable objects.
''' Every list and point field starts as a new empty instance, so callers can add to them without a
''' null check.
''' </summary>
Class gears_obj
    Public d_AngleKK As Double
    Public d_AngleFK As Double
    Public o_ArcFCenter As New Point3d
    Public d_ArcFRadius As Double
    Public d_ArcFStartAngle As Double
    Public d_ArcFEndAngle As Double
    Public d_ArcFRStartAngle As Double
    Public d_ArcFREndAngle As Double
    Public i_FRF As Integer
    Public i_KRF As Integer
    Public b_FL As Boolean
    Public tco_LineFFList As New List(Of Point3d_Vector3d)
    Public o_ArcFRCenter As New Point3d
    Public d_ArcFRRadius As Double
    Public tco_LineFLList As New List(Of Point3d_Vector3d)
    Public tco_EvoluteList As New List(Of Point3d_Vector3d)
    Public d_EvoluteStartTangente As Double
    Public d_EvoluteEndTangente As Double
    Public tco_LineKFList As New List(Of Point3d_Vector3d)
    Public o_ArcKRCenter As New Point3d
    Public d_ArcKRRadius As Double
    Public d_ArcKRStartAngle As Double
    Public d_ArcKREndAngle As Double
    Public o_ArcKCenter As New Point3d
    Public d_ArcKRadius As Double
    Public d_ArcKStartAngle As Double
    Public d_ArcKEndAngle As Double
    Public o_ArcKVCenter As New Point3d
    Public d_ArcKVRadius As Double
    Public d_ArcKVStartAngle As Double
    Public d_ArcKVEndAngle As Double
    Public tco_TMAcrossTeethList As New List(Of Point3d_Vector3d)
    Public d_TMAcrossTeethAngle As Double
    Public o_TMRollerPoint1 As New Point3d
    Public o_TMRollerPoint2 As New Point3d
    Public d_TMRollerRadius As Double
    Public d_TMRollerAngle As Double
    ''' <summary>
    ''' Each instance gets its own GearParaValue, so parameter sets are not shared unless a caller
    ''' assigns the same reference.
    ''' </summary>
    Public P As New GearParaValue
    Public tc_first As New List(Of Point3d_Vector3d)
    ''' <summary>
    ''' These four lists are typed as Object, so they accept any entity and readers must cast each
    ''' item.
    ''' </summary>
    Public DrawEntities As New List(Of Object)
    Public DrawEntitiesAxes As New List(Of Object)
    Public DrawEntitiesTMAcrossTeeth As New List(Of Object)
    Public DrawEntitiesTMRoller As New List(Of Object)
End Class
