' Builds the flat drawing outline of a gear from the profile pieces held in a gears_obj, adds axis
' lines and measurement figures, and writes the parameters and the resulting geometry to an XML
' file. GearGeoCalMRoller stores roller positions, radius and angle in the gears_obj, and
' GearDrawEntities later reads them back to draw the roller figure. GearDrawEntities turns one
' half tooth into a full set of teeth through rotate, mirror, invert and repeat steps, then passes
' the list to GearDrawEntitiesMergeArcs. XmlGeometrySave serialises the parameter block and the
' four entity lists that GearDrawEntities filled. Point3dEquals and DblValueEquals supply the
' tolerance used to decide whether arcs meet.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Xml

Partial Friend Class clsGear
#Region "Variables"
#End Region


    ''' <summary>
    ''' Places two roller centres on a circle of radius RTMR, a chord md_trdm apart, and stores them
    ''' with the roller radius and a rotation angle in po_Gear, where GearDrawEntities reads them to
    ''' draw the roller figure.
    ''' </summary>
    Private Function GearGeoCalMRoller(ByRef po_Gear As gears_obj) As Boolean

        ' Testing Mass Rollers Calculation

        Dim Delta As Double

        ' If any of the three inputs is zero, nothing is written to po_Gear and the caller still
        ' gets True, so the roller fields keep whatever they held before.
        If md_trd = 0 Or md_trdm = 0 Or md_trma = 0 Then
            Return True
        End If


        Dim mu_b As Double
        Dim mu_e As Double
        Dim RTMR As Double

        ' Both values are ratios against md_db, and their sum becomes the rotation applied to the
        ' roller figure when it is drawn.
        mu_b = Me.md_sb / md_db
        mu_e = Me.md_eb / md_db

        ' Delta is computed by Cal_delta from md_z before RTMR is derived from it.
        Cal_delta(Delta, md_z)

        ' A chord of length c between two points at angle Delta on a circle of radius R satisfies
        ' c = 2·R·sin(Delta/2), so R = c / (2·sin(Delta/2)); for md_trdm = 10 and Delta = π/3,
        ' sin(π/6) = 0.5 and RTMR = 10.
        RTMR = md_trdm / (2 * Sin(Delta / 2))

        ' po aus Zahnmittelpunkt (Neigungswinkel der Drehachse ist bereits berücksichtigt)
        po_Gear.o_TMRollerPoint1 = New Point3d(RTMR, 0, 0)
        ' With RTMR = 10 and Delta = π/3, the points are (10, 0) and (5, 8.66), which lie exactly
        ' 10 apart, matching md_trdm.
        po_Gear.o_TMRollerPoint2 = New Point3d(RTMR * Cos(Delta), RTMR * Sin(Delta), 0)

        ' The stored radius is half of md_trd, so md_trd is used as a diameter.
        po_Gear.d_TMRollerRadius = md_trd / 2
        po_Gear.d_TMRollerAngle = mu_b + mu_e

        Return True

    End Function

    ''' <summary>
    ''' Builds one half tooth as an ordered list of arcs, lines and an evolute, rotates and mirrors
    ''' it into a full tooth, copies the tooth around the centre, merges touching arcs, and replaces
    ''' DrawEntities; it then rebuilds the axis, across-teeth and roller lists. It returns True on
    ''' every path that finishes.
    ''' </summary>
    Function GearDrawEntities(ByRef o_Gear As gears_obj) As Boolean

        ' The order in which pieces are added here fixes the order of the final outline, and
        ' GearDrawEntitiesMergeArcs only joins neighbours in list order.
        Dim L_objE1 As New List(Of Object)  ' Object Entities. Temporär

        ' An arc whose start and end angles are exactly equal has no length and is left out; the
        ' same test is used for the K arc below.
        If o_Gear.d_ArcFStartAngle <> o_Gear.d_ArcFEndAngle Then
            L_objE1.Add(New GearArc(o_Gear.o_ArcFCenter, o_Gear.d_ArcFRadius, o_Gear.d_ArcFStartAngle, o_Gear.d_ArcFEndAngle, False))
        End If
        ' i_FRF chooses the shape: 1 adds a line from the first two list points, 2 adds an arc
        ' with start and end angles swapped and Clockwise True, and any other value adds nothing.
        If o_Gear.i_FRF = 1 Then
            L_objE1.Add(New GearLine(o_Gear.tco_LineFFList.Item(0).P, o_Gear.tco_LineFFList.Item(1).P))
        ElseIf o_Gear.i_FRF = 2 Then
            L_objE1.Add(New GearArc(o_Gear.o_ArcFRCenter, o_Gear.d_ArcFRRadius, o_Gear.d_ArcFREndAngle, o_Gear.d_ArcFRStartAngle, True))
        End If

        ' The FL line is only added when b_FL is set, and it uses the first two entries of
        ' tco_LineFLList.
        If o_Gear.b_FL Then
            L_objE1.Add(New GearLine(o_Gear.tco_LineFLList.Item(0).P, o_Gear.tco_LineFLList.Item(1).P))
        End If

        ' The evolute is always part of the half tooth, built from its point list and its two
        ' tangent values.
        L_objE1.Add( _
                   New GearEvolute(o_Gear.tco_EvoluteList, _
                               o_Gear.d_EvoluteStartTangente, _
                               o_Gear.d_EvoluteEndTangente))

        ' i_KRF works like i_FRF, except that value 2 keeps the angle order and adds a
        ' counter-clockwise arc.
        If o_Gear.i_KRF = 1 Then
            L_objE1.Add(New GearLine(o_Gear.tco_LineKFList.Item(0).P, o_Gear.tco_LineKFList.Item(1).P))
        ElseIf o_Gear.i_KRF = 2 Then
            L_objE1.Add( _
                   New GearArc(o_Gear.o_ArcKRCenter, o_Gear.d_ArcKRRadius, o_Gear.d_ArcKRStartAngle, o_Gear.d_ArcKREndAngle, False))
        End If

        If o_Gear.d_ArcKStartAngle <> o_Gear.d_ArcKEndAngle Then
            L_objE1.Add(New GearArc(o_Gear.o_ArcKCenter, o_Gear.d_ArcKRadius, o_Gear.d_ArcKStartAngle, o_Gear.d_ArcKEndAngle, False))
        End If


        ' Rotationswinkel
        Dim RotAngle As Double
        ' For i_GT = 0 the half is turned by the negative of d_AngleKK; for any other value it is
        ' turned by d_AngleFK. The same angle is used later for the extra KV arc.
        If o_Gear.P.i_GT = 0 Then
            RotAngle = -o_Gear.d_AngleKK
        Else
            RotAngle = o_Gear.d_AngleFK
        End If

        ' Rotiere Häflte
        Dim L_objE2 As New List(Of Object)    ' Object Entities. Temporär
        ' The lists hold Object and Option Strict is Off, so Rotate2D, Mirror2D, copy, Inversion2D
        ' and Clone are resolved at run time, and each entity type must provide them.
        For Each objE In L_objE1
            L_objE2.Add(objE.Rotate2D(RotAngle))
        Next

        ' Spiegle Hälfte (Symmetriachse = X-Achse)
        Dim L_objE3 As New List(Of Object)    ' Object Entities. Temporär
        ' Each rotated entity is mirrored to make the other half of the tooth, in the same order
        ' as the rotated half.
        For Each objE In L_objE2
            L_objE3.Add(objE.Mirror2D())
        Next

        ' 1-te Hälfte. Inversion beim Hohlrad
        Dim L_objE4 As New List(Of Object)    ' Object Entities. Temporär

        ' Both branches join the rotated half with the mirrored half taken in reverse order and
        ' passed through Inversion2D. Only the order differs: for i_GT = 0 the rotated half comes
        ' first, otherwise the inverted mirrored half comes first.
        If o_Gear.P.i_GT = 0 Then

            '************* Innenverzahnung. Nur 2-te Hälfte wird invertiert
            For Each objE In L_objE2
                L_objE4.Add(objE.copy())
            Next
            ' Umkehr L_objE3 und invertiere 2d
            For ii = L_objE3.Count - 1 To 0 Step -1
                ' Walking the mirrored list backwards runs the second half in the opposite
                ' direction to the first.
                L_objE4.Add(L_objE3(ii).Inversion2D())
            Next
        Else
            For ii = L_objE3.Count - 1 To 0 Step -1
                L_objE4.Add(L_objE3(ii).Inversion2D())
            Next
            For Each objE In L_objE2
                L_objE4.Add(objE.copy())
            Next
        End If

        ' Anzahl der Schritte
        Dim I_Step As Integer
        ' A positive i_NoT sets the number of tooth copies directly. Otherwise d_z is rounded up
        ' by adding 0.999 and truncating: 17 gives 17 and 17.5 gives 18, but 17.0005 gives 17.
        If o_Gear.P.i_NoT > 0 Then
            I_Step = o_Gear.P.i_NoT
        Else
            I_Step = CInt(Fix(o_Gear.P.d_z + 0.999))
        End If
        ' Taking 1 off turns the count into the last loop index, so the loop at 134 runs exactly
        ' that many times.
        I_Step = I_Step - 1

        Dim dmu_Bogen As Double
        Dim L_objE5 As New List(Of Object)    ' Object Entities. Temporär
        ' The angular pitch always uses d_z, even when i_NoT limits the count; for d_z = 20 it is
        ' 2π/20 ≈ 0.31416 rad (18°), so i_NoT = 3 draws teeth at 0°, 18° and 36°.
        dmu_Bogen = 2 * Math.PI / o_Gear.P.d_z

        ' Each pass adds a rotated copy of the whole tooth, so L_objE5 holds the teeth one after
        ' another in angular order.
        For ii = 0 To I_Step
            For Each objE In L_objE4
                L_objE5.Add(objE.Rotate2D(ii * dmu_Bogen))
            Next
        Next


        ' Zusätzlich TMRoller
        If o_Gear.P.i_NoT > 0 Then
            ' Only when a limited number of teeth is drawn, a single KV arc is added, turned by
            ' the same RotAngle as the half tooth.
            Dim oneArc As New GearArc(o_Gear.o_ArcKVCenter, o_Gear.d_ArcKVRadius, _
                                        o_Gear.d_ArcKVStartAngle, o_Gear.d_ArcKVEndAngle, False)
            L_objE5.Add(oneArc.Rotate2D(RotAngle))
        End If


        ' Merging runs after the extra arc has been added, so that arc can also be joined with a
        ' neighbour.
        L_objE5 = GearDrawEntitiesMergeArcs(L_objE5)


        ' Resultate
        o_Gear.DrawEntities.Clear()
        ' Clear empties the previous list object, and the merged list then becomes DrawEntities.
        o_Gear.DrawEntities = L_objE5


        ' Axes will be drawn only once
        o_Gear.DrawEntitiesAxes.Clear()
        ' The axis lines extend to 0.55 times the chosen diameter on each side: d_da when i_GT =
        ' 0, d_df otherwise. With d_df = 100 each line runs from -55 to 55.
        If o_Gear.P.i_GT = 0 Then   ' Innenverzahnung
            Dim oneLine As New GearLine( _
                                      New Point3d(-0.55 * o_Gear.P.d_da, 0, 0), _
                                       New Point3d(0.55 * o_Gear.P.d_da, 0, 0))
            Dim oneLine2 As New GearLine( _
                                      New Point3d(0, -0.55 * o_Gear.P.d_da, 0), _
                                       New Point3d(0, 0.55 * o_Gear.P.d_da, 0))
            o_Gear.DrawEntitiesAxes.Add(oneLine)
            o_Gear.DrawEntitiesAxes.Add(oneLine2)
        Else
            Dim oneLine As New GearLine( _
                                      New Point3d(-0.55 * o_Gear.P.d_df, 0, 0), _
                                       New Point3d(0.55 * o_Gear.P.d_df, 0, 0))
            Dim oneLine2 As New GearLine( _
                                      New Point3d(0, -0.55 * o_Gear.P.d_df, 0), _
                                       New Point3d(0, 0.55 * o_Gear.P.d_df, 0))
            o_Gear.DrawEntitiesAxes.Add(oneLine)
            o_Gear.DrawEntitiesAxes.Add(oneLine2)
        End If

        ' Testing Mass Noten ueber Zaehne (nur eine!)
        o_Gear.DrawEntitiesTMAcrossTeeth.Clear()

        ' The across-teeth figure is drawn only when both d_tzw and d_tw are positive, as one
        ' GearLines built from tco_TMAcrossTeethList and turned by d_TMAcrossTeethAngle.
        If o_Gear.P.d_tzw > 0 And o_Gear.P.d_tw > 0 Then
            Dim L_Line As New GearLines(o_Gear.tco_TMAcrossTeethList)
            o_Gear.DrawEntitiesTMAcrossTeeth.Add(L_Line.Rotate2D(o_Gear.d_TMAcrossTeethAngle))
        End If

        ' Testing Mass Roller
        o_Gear.DrawEntitiesTMRoller.Clear()

        ' Draws the two roller circles and the line joining their centres, all turned by
        ' d_TMRollerAngle. This reads the points, radius and angle that GearGeoCalMRoller stores,
        ' and it is gated on the P fields rather than on the md_ fields that method checks.
        If o_Gear.P.d_trd > 0 And o_Gear.P.d_trdm > 0 And o_Gear.P.d_trma > 0 Then
            Dim oneCircle1 As New GearCircle(o_Gear.o_TMRollerPoint1, o_Gear.d_TMRollerRadius)
            o_Gear.DrawEntitiesTMRoller.Add(oneCircle1.Rotate2D(o_Gear.d_TMRollerAngle))

            Dim oneCircle2 As New GearCircle(o_Gear.o_TMRollerPoint2, o_Gear.d_TMRollerRadius)
            o_Gear.DrawEntitiesTMRoller.Add(oneCircle2.Rotate2D(o_Gear.d_TMRollerAngle))

            Dim oneLine As New GearLine(o_Gear.o_TMRollerPoint1, o_Gear.o_TMRollerPoint2)
            o_Gear.DrawEntitiesTMRoller.Add(oneLine.Rotate2D(o_Gear.d_TMRollerAngle))
        End If

        Return True

    End Function

    ''' <summary>
    ''' Makes one pass over the list and joins each arc with the arc just before it when they can be
    ''' merged, then checks the last and first entries once more so that an outline that closes on
    ''' itself does not keep a split arc at the seam.
    ''' </summary>
    Private Function GearDrawEntitiesMergeArcs(ByVal objE1 As List(Of Object)) As List(Of Object)

        ' Fügt Bögen zusammen, wenn sie gleichen Punkt, gleiche Mitte, gleiche Richtung (Clockwise) und gleiche Radius haben.
        ' Erleichtert die Übernahme nach Draw-Typ

        Dim obj1 As Object = Nothing
        Dim obj2 As Object = Nothing
        Dim objA1 As GearArc = Nothing
        Dim objA2 As GearArc = Nothing
        Dim L_objE2 As New List(Of Object)

        ' Entries that are not arcs, and arcs that cannot be joined, go to the result through
        ' Clone; a joined arc is built new from the two it replaces.
        For ii As Integer = 0 To objE1.Count - 1
            obj1 = objE1(ii)
            If TypeOf obj1 Is GearArc Then
                ' Bogen kommt die Erste Male
                If L_objE2.Count = 0 Then
                    L_objE2.Add(obj1.Clone)
                Else
                    ' zweites, drittes, ... Mal. Untersuchung und eventuell Zusammenfügung mit Vorgänger
                    obj2 = L_objE2(L_objE2.Count - 1)

                    If TypeOf obj2 Is GearArc Then
                        objA1 = obj1
                        objA2 = obj2
                        ' Joining needs the same centre, the same direction and the same radius,
                        ' and the previous arc must end where this one starts. For example, arcs
                        ' 0→0.5 and 0.5→1.0 about one centre become a single arc 0→1.0. Because
                        ' the result's last element is replaced in place, a run of three or more
                        ' arcs collapses into one.
                        If Point3dEquals(objA2.CenterPoint, objA1.CenterPoint) AndAlso _
                           objA2.Clockwise = objA1.Clockwise AndAlso _
                           DblValueEquals(objA2.Radius, objA1.Radius) AndAlso _
                           Point3dEquals(objA2.EndPoint, objA1.StartPoint) Then
                            ' Arcs können zusammengefügt werden. Letzten Element wird als neu definiert.
                            L_objE2(L_objE2.Count - 1) = New GearArc(objA2.CenterPoint, objA2.Radius, objA2.StartAngle, objA1.EndAngle, objA2.Clockwise)
                        Else
                            L_objE2.Add(obj1.Clone)
                        End If
                    Else
                        ' Letztes Element ist kein Bogen (sondern Linie)
                        L_objE2.Add(obj1.Clone)
                    End If
                End If

            Else
                ' eine Line oder ein Punkt 
                L_objE2.Add(obj1.Clone)

            End If
        Next ' For ii

        ' Wenn zwei oder mehrere Elemente in L_objE2 und wenn erstes und letztes Bögen sind, besteht Möglichkeit der Zusammenführung
        If L_objE2.Count >= 2 Then
            ' Wrap-around case: the last arc goes first, so the new first arc runs from the last
            ' arc's start angle to the first arc's end angle.
            obj1 = L_objE2(0)
            If TypeOf obj1 Is GearArc Then
                obj2 = L_objE2(L_objE2.Count - 1)
                If TypeOf obj2 Is GearArc Then
                    objA1 = obj1
                    objA2 = obj2
                    If Point3dEquals(objA2.CenterPoint, objA1.CenterPoint) AndAlso _
                           objA2.Clockwise = objA1.Clockwise AndAlso _
                           DblValueEquals(objA2.Radius, objA1.Radius) AndAlso _
                           Point3dEquals(objA2.EndPoint, objA1.StartPoint) Then
                        ' Arcs können zusammengefügt werden. L_objE2(0) wird neu definiert und letztes Element (L_objE2.count-1) aus der Liste weggenommen
                        L_objE2(0) = New GearArc(objA2.CenterPoint, objA2.Radius, objA2.StartAngle, objA1.EndAngle, objA2.Clockwise)
                        ' The last entry is removed only after its span has been folded into index
                        ' 0, so the count drops by one.
                        L_objE2.RemoveAt(L_objE2.Count - 1)
                    End If
                End If ' TypeOf obj2 is GearArc
            End If ' TypeOf obj1 is GearArc
        End If ' L_objE2.count

        Return L_objE2

    End Function

    ''' <summary>
    ''' Two points are equal when all three coordinates pass DblValueEquals, with the same fixed
    ''' tolerance on each axis.
    ''' </summary>
    Private Function Point3dEquals(ByVal P1 As _
        Point3d, ByVal P2 As Point3d) As Boolean

        If DblValueEquals(P1.x, P2.x) AndAlso _
           DblValueEquals(P1.y, P2.y) AndAlso _
           DblValueEquals(P1.z, P2.z) Then
            Point3dEquals = True
        Else
            Point3dEquals = False
        End If

    End Function

    ''' <summary>
    ''' Checking exact equality first also makes equal infinities compare as equal, which the
    ''' subtraction below would not.
    ''' </summary>
    Private Function DblValueEquals(ByVal V1 As Double, ByVal v2 As Double) As Boolean

        ' Mögliche Toleranz
        Dim MdblTol As Double = 10 ^ -14

        If V1 = v2 Then
            Return True
        End If

        ' The tolerance 1e-14 is absolute, not relative: 1.0 and 1.0 + 5e-15 are equal, but near
        ' 1000 the gap between neighbouring doubles is about 1.1e-13, so there only identical
        ' values pass.
        Return Abs(V1 - v2) < MdblTol

    End Function

    ''' <summary>
    ''' Writes one XML file with a root gear element holding a parameter block of seven groups and
    ''' then the four entity lists, in the order GearDrawEntities fills them. No exception is
    ''' caught, so a writer failure leaves the method before True is returned.
    ''' </summary>
    Function XmlGeometrySave(ByRef o_Gear As gears_obj, ByRef s_File As String) As Boolean

        ' The writer opens s_File itself and uses the encoding from clsGlobal.xmlEncoding.
        Dim objXmlTextWriter As New XmlTextWriter(s_File, clsGlobal.xmlEncoding)

        With objXmlTextWriter

            .Formatting = Formatting.Indented
            .Indentation = 3
            'Mit der nachstehenden Methode wird die XML-Deklaration ausgegeben:
            .WriteStartDocument()

            'Mit der nächsten Anweisungen wird das Startelement ausgegeben
            .WriteStartElement(("gear"))

            ' Die Stammdaten
            ' *****************************************************************************
            .WriteStartElement(("parameter"))

            ' Base Data
            .WriteStartElement(("base"))
            ' Numbers go through IntToStdStr and DblToStdStr, so their text format is set by those
            ' helpers and not by the current culture of the writer.
            .WriteAttributeString(("gstd"), IntToStdStr(o_Gear.P.i_GStd))
            .WriteAttributeString(("nrtol"), DblToStdStr(o_Gear.P.d_NRTol))                    ' Nullradiusttoleranz
            .WriteAttributeString(("y"), DblToStdStr(o_Gear.P.d_y))                            ' Fusshoehe des BP-Zahnstangenprofils  r
            .WriteAttributeString(("c"), DblToStdStr(o_Gear.P.d_c))                            ' Kopfspiel des BP-Zahnstangenprofils  r    
            .WriteAttributeString(("k"), DblToStdStr(o_Gear.P.d_k))                            ' Kopfhoehe des BP-Zahnstangenprofils  r
            .WriteEndElement()

            ' Main_Data
            .WriteStartElement(("main"))
            ' String fields such as s_GP are written as they are; the writer escapes characters
            ' that are special in XML attributes.
            .WriteAttributeString(("gp"), o_Gear.P.s_GP)
            .WriteAttributeString(("gt"), IntToStdStr(o_Gear.P.i_GT))                          ' Geradezahn oder schrägverzahnt
            .WriteAttributeString(("m"), DblToStdStr(o_Gear.P.d_m))
            .WriteAttributeString(("z"), DblToStdStr(o_Gear.P.d_z))
            .WriteAttributeString(("d"), DblToStdStr(o_Gear.P.d_d))                            ' Beta   r
            .WriteAttributeString(("a"), DblToStdStr(o_Gear.P.d_a))                            ' Profliwinkel r
            .WriteAttributeString(("db"), DblToStdStr(o_Gear.P.d_db))                          ' Berechneter Grundkreisdurchmesser
            .WriteEndElement()  ' Main_Data

            ' ProfilData ******************************************************************************************
            .WriteStartElement(("profil"))
            .WriteAttributeString(("gpv"), o_Gear.P.s_GPV)
            .WriteAttributeString(("v"), DblToStdStr(o_Gear.P.d_v))
            .WriteAttributeString(("x"), DblToStdStr(o_Gear.P.d_x))
            .WriteAttributeString(("s"), DblToStdStr(o_Gear.P.d_s))
            .WriteAttributeString(("e"), DblToStdStr(o_Gear.P.d_e))
            .WriteAttributeString(("sb"), DblToStdStr(o_Gear.P.d_sb))
            .WriteAttributeString(("eb"), DblToStdStr(o_Gear.P.d_eb))
            .WriteAttributeString(("zw"), DblToStdStr(o_Gear.P.d_zw))
            .WriteAttributeString(("w"), DblToStdStr(o_Gear.P.d_w))
            .WriteAttributeString(("rd"), DblToStdStr(o_Gear.P.d_rd))
            .WriteAttributeString(("rdm"), DblToStdStr(o_Gear.P.d_rdm))
            .WriteAttributeString(("rma"), DblToStdStr(o_Gear.P.d_rma))

            .WriteEndElement()

            ' Diameter ********************************************************************************************
            .WriteStartElement(("diameter"))
            .WriteAttributeString(("gpd"), o_Gear.P.s_GPD)
            .WriteAttributeString(("da"), DblToStdStr(o_Gear.P.d_da))
            .WriteAttributeString(("df"), DblToStdStr(o_Gear.P.d_df))                          ' Unterer Formkreis
            .WriteEndElement()

            ' Blend_chamfer ***************************************************************************************
            .WriteStartElement(("blend_chamfer"))
            .WriteAttributeString(("gpbc"), o_Gear.P.s_GPBC)
            .WriteAttributeString(("dar"), DblToStdStr(o_Gear.P.d_dar))
            .WriteAttributeString(("dafd"), DblToStdStr(o_Gear.P.d_dafd))
            .WriteAttributeString(("dafa"), DblToStdStr(o_Gear.P.d_dafa))
            .WriteAttributeString(("dfr"), DblToStdStr(o_Gear.P.d_dfr))
            .WriteAttributeString(("dffd"), DblToStdStr(o_Gear.P.d_dffd))
            .WriteAttributeString(("dffa"), DblToStdStr(o_Gear.P.d_dffa))
            .WriteEndElement()

            ' Testing_Mass **************************************************************************************
            .WriteStartElement(("testing_mass"))
            .WriteAttributeString(("tzw"), DblToStdStr(o_Gear.P.d_tzw))
            .WriteAttributeString(("tw"), DblToStdStr(o_Gear.P.d_tw))
            .WriteAttributeString(("trd"), DblToStdStr(o_Gear.P.d_trd))
            .WriteAttributeString(("trdm"), DblToStdStr(o_Gear.P.d_trdm))
            .WriteAttributeString(("trma"), DblToStdStr(o_Gear.P.d_trma))
            .WriteAttributeString(("trdd"), DblToStdStr(o_Gear.P.d_trdd))
            .WriteEndElement()

            ' Geometry **************************************************************************************
            .WriteStartElement(("geometry"))
            .WriteAttributeString(("not"), IntToStdStr(o_Gear.P.i_NoT))
            .WriteAttributeString(("evgeo"), IntToStdStr(o_Gear.P.i_EvGeo))                    ' Evolute Option                            r
            .WriteAttributeString(("evtol"), DblToStdStr(o_Gear.P.d_EvTol))                    ' Toleranz beim Evolutenzeichnen            r
            .WriteAttributeString(("figurename"), o_Gear.P.s_FigureName)
            .WriteAttributeString(("xcentre"), DblToStdStr(o_Gear.P.d_XCentre))
            .WriteAttributeString(("ycentre"), DblToStdStr(o_Gear.P.d_YCentre))
            .WriteAttributeString(("angle"), DblToStdStr(o_Gear.P.d_Angle))
            .WriteEndElement()

            .WriteEndElement()  ' parameter

            ' Each list gets its own wrapper element, and every entry is written by
            ' XmlGeometrySaveEntity, even when the list is empty.
            .WriteStartElement(("DrawEntities"))
            For Each objE In o_Gear.DrawEntities
                XmlGeometrySaveEntity(objXmlTextWriter, objE)
            Next
            .WriteEndElement()

            .WriteStartElement(("DrawEntitiesAxes"))
            For Each objE In o_Gear.DrawEntitiesAxes
                XmlGeometrySaveEntity(objXmlTextWriter, objE)
            Next
            .WriteEndElement()

            .WriteStartElement(("DrawEntitiesTMAcrossTeeth"))
            For Each objE In o_Gear.DrawEntitiesTMAcrossTeeth
                XmlGeometrySaveEntity(objXmlTextWriter, objE)
            Next
            .WriteEndElement()

            .WriteStartElement(("DrawEntitiesTMRoller"))
            For Each objE In o_Gear.DrawEntitiesTMRoller
                XmlGeometrySaveEntity(objXmlTextWriter, objE)
            Next
            .WriteEndElement()

            .WriteEndElement()  ' gear
            ' Close writes the closing elements and releases the file, so the output is only
            ' complete after this call.
            .Close()

        End With

        objXmlTextWriter = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Writes one entity as an element named after its type. The first matching TypeOf branch wins,
    ''' and an object of any other type writes nothing.
    ''' </summary>
    Private Sub XmlGeometrySaveEntity(ByRef objXML As XmlTextWriter, ByRef objEntity As Object)
        With objXML
            If TypeOf objEntity Is GearArc Then
                Dim oneArc As GearArc = objEntity
                .WriteStartElement(("GearArc"))
                .WriteAttributeString(("CenterPoint.x"), DblToStdStr(oneArc.CenterPoint.x))
                .WriteAttributeString(("CenterPoint.y"), DblToStdStr(oneArc.CenterPoint.y))
                .WriteAttributeString(("CenterPoint.z"), DblToStdStr(oneArc.CenterPoint.z))
                .WriteAttributeString(("Radius"), DblToStdStr(oneArc.Radius))
                .WriteAttributeString(("StartAngle"), DblToStdStr(oneArc.StartAngle))
                .WriteAttributeString(("EndAngle"), DblToStdStr(oneArc.EndAngle))
                .WriteAttributeString(("Clockwise"), BoolToStdStr(oneArc.Clockwise))
                .WriteEndElement()

            ElseIf TypeOf objEntity Is GearCircle Then
                Dim oneCircle As GearCircle = objEntity
                .WriteStartElement(("GearCircle"))
                .WriteAttributeString(("CenterPoint.x"), DblToStdStr(oneCircle.CenterPoint.x))
                .WriteAttributeString(("CenterPoint.y"), DblToStdStr(oneCircle.CenterPoint.y))
                .WriteAttributeString(("CenterPoint.z"), DblToStdStr(oneCircle.CenterPoint.z))
                .WriteAttributeString(("Radius"), DblToStdStr(oneCircle.Radius))
                .WriteEndElement()

            ElseIf TypeOf objEntity Is GearEvolute Then
                Dim oneEvolute As GearEvolute = objEntity
                .WriteStartElement(("GearEvolute"))
                ' The evolute stores its two tangent values as attributes and then one child
                ' element per entry of PVList, each holding a point and a vector.
                .WriteAttributeString(("StartTangente"), DblToStdStr(oneEvolute.StartTangente))
                .WriteAttributeString(("EndTangente"), DblToStdStr(oneEvolute.EndTangente))
                For Each pv As Point3d_Vector3d In oneEvolute.PVList
                    .WriteStartElement(("Point3d_Vector3d"))
                    .WriteAttributeString(("Point3d.x"), DblToStdStr(pv.P.x))
                    .WriteAttributeString(("Point3d.y"), DblToStdStr(pv.P.y))
                    .WriteAttributeString(("Point3d.z"), DblToStdStr(pv.P.z))
                    .WriteAttributeString(("Vector3d.x"), DblToStdStr(pv.V.x))
                    .WriteAttributeString(("Vector3d.y"), DblToStdStr(pv.V.y))
                    .WriteAttributeString(("Vector3d.z"), DblToStdStr(pv.V.z))
                    .WriteEndElement()
                Next
                .WriteEndElement()

            ElseIf TypeOf objEntity Is GearLine Then
                Dim oneLine As GearLine = objEntity
                .WriteStartElement(("GearLine"))
                .WriteAttributeString(("StartPoint.x"), DblToStdStr(oneLine.StartPoint.x))
                .WriteAttributeString(("StartPoint.y"), DblToStdStr(oneLine.StartPoint.y))
                .WriteAttributeString(("StartPoint.z"), DblToStdStr(oneLine.StartPoint.z))
                .WriteAttributeString(("EndPoint.x"), DblToStdStr(oneLine.EndPoint.x))
                .WriteAttributeString(("EndPoint.y"), DblToStdStr(oneLine.EndPoint.y))
                .WriteAttributeString(("EndPoint.z"), DblToStdStr(oneLine.EndPoint.z))
                .WriteEndElement()

            ElseIf TypeOf objEntity Is GearLines Then
                Dim oneLines As GearLines = objEntity
                .WriteStartElement(("GearLines"))
                ' GearLines is written only as its list of point and vector pairs, with no
                ' attributes of its own.
                For Each pv As Point3d_Vector3d In oneLines.PVList
                    .WriteStartElement(("Point3d_Vector3d"))
                    .WriteAttributeString(("Point3d.x"), DblToStdStr(pv.P.x))
                    .WriteAttributeString(("Point3d.y"), DblToStdStr(pv.P.y))
                    .WriteAttributeString(("Point3d.z"), DblToStdStr(pv.P.z))
                    .WriteAttributeString(("Vector3d.x"), DblToStdStr(pv.V.x))
                    .WriteAttributeString(("Vector3d.y"), DblToStdStr(pv.V.y))
                    .WriteAttributeString(("Vector3d.z"), DblToStdStr(pv.V.z))
                    .WriteEndElement()
                Next
                .WriteEndElement()
            End If
        End With
    End Sub

End Class
