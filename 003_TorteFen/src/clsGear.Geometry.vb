Imports System.Math

Partial Friend Class clsGear

#Region " Declaration - Konstruktion"

#Region " Declaration Gear Geometrie"

#End Region

#End Region '********************************************************************************************************************************************************************

#Region " Calculation Gear Geometry"

    Public Function GearGeoCal(ByRef o_Gear As gears_obj, ByVal i_Flag As Integer) As Boolean
        'Parameter
        'o_Gear:            Objekt vom Typ Gears_obj (Referenceparamter)
        'i_Flag:            0: Paras werden gelesen und im Objekt o_Gear abgelegt
        '                   sonst: Paras werden aus Objekt o_Gear übernommen und berechnet

#Region " Declaration"
        Dim d_Angle As Double
        '..............................................................................................

        Dim d_r1 As Double
        Dim d_r2 As Double

        Dim d_ArcFCenter As New Point3d
        Dim d_ArcKCenter As New Point3d
        Dim d_ArcFKVector As New Vector3d
        Dim d_ArcFRVector As New Vector3d

        Dim tco_Line1EndPoint As Point3d_Vector3d = Nothing

        Dim tco_pv As Point3d_Vector3d = Nothing
#End Region

        ' Flag 0 reads the stored parameters into o_Gear. Any other flag resets the store, writes
        ' o_Gear's parameters into it, recalculates and reads them back, so o_Gear.P also carries
        ' the derived values.
        If i_Flag = 0 Then                      'Parameter lesen ****************************************************************************
            If Not ParaStatus() Then
                GearGeoCal = False
                Exit Function
            End If
            GearGeoPGet(o_Gear)                 'Für nächste Abarbeitungen soll die Parameter als Liste geführt
        Else                                    'von außen kann Verändert werden
            ParaReset()

            GearGeoPPut(o_Gear)

            If Not ParaCal("") Then
                GearGeoCal = False
                Exit Function
            End If

            GearGeoPGet(o_Gear)
        End If

        '....................................................................................................
        If Not ParaStatus() Then
            GearGeoCal = False
            Exit Function
        End If

        ' External gears have the tip outside and the root inside, and internal gears swap them.
        ' d_r1 is thus always the circle at the involute's outer end and d_r2 the one at its inner
        ' end.
        If mi_GT = 0 Then
            d_r1 = md_da
            d_r2 = md_df
        Else
            d_r1 = md_df
            d_r2 = md_da
        End If

        Dim d_AngleKF As Double
        ' sb is an arc length on the base circle of radius db/2, so sb/db is half the tooth angle
        ' there. With sb = 5 and db = 50 the angle is 0.1 rad, half of the 0.2 rad the full
        ' thickness subtends. eb/db is the same for the space.
        d_AngleKF = md_sb / md_db
        Dim d_KFF As Double
        d_KFF = md_eb / md_db

        o_Gear.d_AngleKK = d_AngleKF
        o_Gear.d_AngleFK = d_KFF                 '07.08.03

        'a getriebeitiges Profil (Kreisstück)
        If md_xfk = 0 And md_yfk = 0 Then    '28.8.2003
            ' Both values are diameters. With the root below the base circle, the arc runs to
            ' angle 0, where the involute starts.
            If d_r2 < md_db Then 'Fussrundung schneidet Grundkreis = reale Werte d_r2 = getriebe
                d_Angle = 0
            Else
                d_Angle = AngleCircleEvolvente(md_db, d_r2)
            End If
        Else
            ' ATan(y/x) returns -pi/2..pi/2, so the foot point must lie right of the centre for
            ' this to give its polar angle.
            d_Angle = ATan(md_yfk / md_xfk)
        End If

        ' For external gears the drawn segment runs from the space mirror line at -AngleFK to the
        ' tooth mirror line at +AngleKK. The involute's base point lies on the +x axis, at angle
        ' 0.
        o_Gear.o_ArcFCenter = New Point3d(0, 0, 0)
        o_Gear.d_ArcFRadius = d_r2 / 2
        o_Gear.d_ArcFStartAngle = -o_Gear.d_AngleFK   'in VBS statt dFwinkeljf
        o_Gear.d_ArcFEndAngle = d_Angle       'in VBS statt dFwinkeljk

        o_Gear.i_FRF = 0
        ' A coordinate of exactly 0 means "not given" throughout. When both fillet centre
        ' coordinates are zero and both foot point coordinates are nonzero, a straight line is
        ' built instead of a fillet. A point with only one zero coordinate gets neither.
        If md_xfm = 0 And md_yfm = 0 Then 'kein RundungsflusslÃ¤nge in fuÃŸ fÃ¼r Evolutionverzahnung 18.08.2003
            If Not (md_xfk = 0) And Not (md_yfk = 0) Then
                o_Gear.i_FRF = 1 'KundungsfusslÃ¤ng geomatrishen versruf

                tco_pv = New Point3d_Vector3d(New Point3d(md_xfk, md_yfk, 0), UnitVector(New Vector3d(0, 0, 0)))
                ' Lists on o_Gear are only appended to here, never cleared, so calling this twice
                ' on the same object doubles the geometry.
                o_Gear.tco_LineFFList.Add(tco_pv)
                Dim i_counter As Integer = o_Gear.tco_LineFFList.Count

                tco_Line1EndPoint = tco_pv
                tco_pv = New Point3d_Vector3d(New Point3d(md_xfe, md_yfe, 0), UnitVector(New Vector3d(0, 0, 0)))
                o_Gear.tco_LineFFList.Add(tco_pv)
                i_counter = o_Gear.tco_LineFFList.Count

                tco_Line1EndPoint = tco_pv
            End If
        End If

        '2.Punkt(md_xfm,md_yfm) FuÃŸrundung Bogen Kreuzstuek17.08.2003
        If Not (md_xfm = 0) And Not (md_yfm = 0) And Not (md_xfk = 0) And Not (md_yfk = 0) Then
            o_Gear.i_FRF = 2
            o_Gear.o_ArcFRCenter = New Point3d(md_xfm, md_yfm, 0)
            o_Gear.d_ArcFRRadius = md_dfr

            d_ArcFCenter = New Point3d(md_xfm, md_yfm, 0)
            ' A point offset by (xfm, 0) from the centre gives the horizontal reference ray from
            ' which the angles are measured.
            d_ArcKCenter = New Point3d(2 * md_xfm, md_yfm, 0)
            d_ArcFKVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)
            d_ArcFCenter = New Point3d(md_xfm, md_yfm, 0)
            '1.Punckt (md_xfe,md_yfe)
            If md_xfe = 0 Then md_xfe = md_xfm
            d_ArcKCenter = New Point3d(md_xfe, md_yfe, 0)

            d_ArcFRVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)
            o_Gear.d_ArcFRStartAngle = ArcCos(ScalarProduct(d_ArcFKVector, d_ArcFRVector))
            ' Atan only covers -pi/2..pi/2, so adding pi places the start ray in the left half. A
            ' zero result, including the vertical ray produced when xfe was 0, is mapped to pi/2.
            If d_ArcFRVector.x = 0 Then
                o_Gear.d_ArcFRStartAngle = 0
            Else
                o_Gear.d_ArcFRStartAngle = System.Math.Atan(d_ArcFRVector.y / d_ArcFRVector.x)
            End If
            If o_Gear.d_ArcFRStartAngle = 0 Then
                o_Gear.d_ArcFRStartAngle = md_pi / 2
            Else
                o_Gear.d_ArcFRStartAngle = md_pi + o_Gear.d_ArcFRStartAngle
            End If

            d_ArcFCenter = New Point3d(md_xfm, md_yfm, 0)
            d_ArcKCenter = New Point3d(md_xfe, md_yfe, 0)
            d_ArcFKVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)

            d_ArcFCenter = New Point3d(md_xfm, md_yfm, 0)
            d_ArcKCenter = New Point3d(md_xfk, md_yfk, 0)

            d_ArcFRVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)
            ' The end angle is the start angle plus the angle between the rays to the involute
            ' foot point and to the circle-side foot point.
            o_Gear.d_ArcFREndAngle = o_Gear.d_ArcFRStartAngle + ArcCos(ScalarProduct(d_ArcFKVector, d_ArcFRVector))
        End If

        'evolventenverzahnung teil
        'prug ob d_xfe & d_yfe = d_db /2 16.08.2003
        o_Gear.b_FL = False
        ' A zero foot point is replaced by the root radius on the x axis. This writes the field,
        ' so the substituted value stays in md_xfe for the rest of this call and after it.
        If md_xfe = 0 And md_yfe = 0 Then
            md_xfe = d_r2 / 2
        End If

        ' No involute exists below the base circle. A radial line from the foot point to the base
        ' circle bridges the gap, and the involute starts at roll angle 0.
        If md_xfe < md_db / 2 Then 'kreusteil d_db nicht 0 aber xfe < d_db/2
            o_Gear.b_FL = True 'fuss evolventor geomatische_Versatz '15.08.2003

            tco_pv = New Point3d_Vector3d(New Point3d(md_xfe, 0, 0), UnitVector(New Vector3d(0, 0, 0)))
            o_Gear.tco_LineFLList.Add(tco_pv)
            Dim i_counter As Integer = o_Gear.tco_LineFLList.Count

            tco_Line1EndPoint = tco_pv              'geomatrische_Versatz 'direkt öber d_db gehen

            tco_pv = New Point3d_Vector3d(New Point3d(md_db / 2, 0, 0), UnitVector(New Vector3d(0, 0, 0)))
            o_Gear.tco_LineFLList.Add(tco_pv)
            i_counter = o_Gear.tco_LineFLList.Count

            tco_Line1EndPoint = tco_pv
        End If

        If md_xfe < md_db / 2 Then 'kreusteil d_db nicht 0 aber xfe < d_db/2
            o_Gear.d_EvoluteStartTangente = 0       'geomatrische_Versatz
        Else
            ' The involute roll parameter at radius r is sqrt((r/rb)^2 - 1). With db = 40 and a
            ' foot point 25 from the centre, 2*25/40 = 1.25 and the tangent is sqrt(1.5625 - 1) =
            ' 0.75.
            o_Gear.d_EvoluteStartTangente = System.Math.Sqrt((2 * Pythagoras(md_yfe, md_xfe) / md_db) ^ 2 - 1)
        End If

        ' Either tip coordinate being zero falls back to the circle d_r1, whereas the foot point
        ' falls back only when both are zero.
        If (md_yae = 0) Or (md_xae = 0) Then    '28.8.2003
            ' d_r1 is a diameter, so it is divided by db directly. It must be at least db,
            ' otherwise Sqrt gets a negative argument and returns NaN.
            o_Gear.d_EvoluteEndTangente = System.Math.Sqrt((d_r1 / md_db) ^ 2 - 1)   'in VBS statt da(r1)
        Else
            o_Gear.d_EvoluteEndTangente = System.Math.Sqrt((2 * Pythagoras(md_yae, md_xae) / md_db) ^ 2 - 1)
        End If

        'Unabhängig von getriebe und Hohlzahn
        Cal_EvPoints(o_Gear.tco_EvoluteList, md_db, o_Gear.d_EvoluteStartTangente, o_Gear.d_EvoluteEndTangente, md_EvTol)

        ''Zahnköpf'
        o_Gear.i_KRF = 0
        'keine Rundung Zahnkopf geometrishen Versuftz 17.08.2003
        If md_xam = 0 And md_yam = 0 And Not md_xak = 0 And Not md_yak = 0 Then
            o_Gear.i_KRF = 1       'geometrischen Versatz '17.08.2003

            tco_pv = New Point3d_Vector3d(New Point3d(md_xae, md_yae, 0), UnitVector(New Vector3d(0, 0, 0)))
            o_Gear.tco_LineKFList.Add(tco_pv)
            Dim i_counter As Integer = o_Gear.tco_LineKFList.Count

            tco_Line1EndPoint = tco_pv

            tco_pv = New Point3d_Vector3d(New Point3d(md_xak, md_yak, 0), UnitVector(New Vector3d(0, 0, 0)))
            o_Gear.tco_LineKFList.Add(tco_pv)
            i_counter = o_Gear.tco_LineKFList.Count

            tco_Line1EndPoint = tco_pv
        End If

        'Rundung Kopf '17.08.2003
        If Not (md_xam = 0) And Not (md_yam = 0) And Not (md_xak = 0) And Not (md_yak = 0) Then
            o_Gear.i_KRF = 2    'Zahnkopf Rundung '17.08.2003
            o_Gear.o_ArcKRCenter = New Point3d(md_xam, md_yam, 0)

            o_Gear.d_ArcKRRadius = md_dar

            d_ArcFCenter = New Point3d(md_xam, md_yam, 0)
            d_ArcKCenter = New Point3d(2 * md_xam, md_yam, 0)

            d_ArcFKVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)

            d_ArcFCenter = New Point3d(md_xam, md_yam, 0)
            d_ArcKCenter = New Point3d(md_xae, md_yae, 0)

            d_ArcFRVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)
            ' ArcCos gives only 0..pi and loses the side. The start ray to the involute tip point
            ' is therefore taken below the horizontal, and the end ray to the circle-side point
            ' above it.
            o_Gear.d_ArcKRStartAngle = -(ArcCos(ScalarProduct(d_ArcFKVector, d_ArcFRVector)))

            d_ArcFCenter = New Point3d(md_xam, md_yam, 0)
            d_ArcKCenter = New Point3d(2 * md_xam, md_yam, 0)

            d_ArcFKVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)

            d_ArcFCenter = New Point3d(md_xam, md_yam, 0)
            d_ArcKCenter = New Point3d(md_xak, md_yak, 0)
            d_ArcFRVector = New Vector3d(d_ArcFCenter, d_ArcKCenter)

            o_Gear.d_ArcKREndAngle = ArcCos(ScalarProduct(d_ArcFKVector, d_ArcFRVector))

        End If
        'Kopfrundung'
        If md_xak = 0 And md_yak = 0 Then               '28.8.2003
            d_Angle = AngleCircleEvolvente(md_db, d_r1)   'in VBS statt da(r1)
        Else
            ' The tip arc starts at the polar angle of the circle-side tip point. If that point is
            ' zero, it starts where the involute meets the d_r1 circle.
            d_Angle = ATan(md_yak / md_xak)
        End If

        o_Gear.o_ArcKCenter = New Point3d(0, 0, 0)
        o_Gear.d_ArcKRadius = d_r1 / 2
        o_Gear.d_ArcKStartAngle = d_Angle
        o_Gear.d_ArcKEndAngle = o_Gear.d_AngleKK

        'Zahnlücken.........................................................................................................
        If Not mi_NoT = 0 Then
            o_Gear.o_ArcKVCenter = New Point3d(0, 0, 0)
            o_Gear.d_ArcKVRadius = md_df / 2
            ' One pitch angle is 2*(AngleKK + AngleFK) = 2*(sb + eb)/db. Since sb + eb is the base
            ' pitch, this equals 2*pi/z. With z = 20 it is about 0.314 rad, and the gap arc spans
            ' mi_NoT of them.
            d_Angle = (mi_NoT * 2.0 * (o_Gear.d_AngleKK + o_Gear.d_AngleFK))

            If mi_GT = 0 Then
                o_Gear.d_ArcKVStartAngle = d_Angle - o_Gear.d_AngleFK
                o_Gear.d_ArcKVEndAngle = -o_Gear.d_AngleFK
            Else
                ' For internal gears the same span is shifted back one pitch and forward by the
                ' tooth half angle.
                o_Gear.d_ArcKVStartAngle = d_Angle + o_Gear.d_AngleKK - 2 * (o_Gear.d_AngleKK + o_Gear.d_AngleFK)
                o_Gear.d_ArcKVEndAngle = -o_Gear.d_AngleFK - (o_Gear.d_AngleKK + o_Gear.d_AngleFK)
            End If
        End If

        'Zahndickenmessung'
        GearGeoCalMAcrossTeeth(o_Gear)          'Tooth Thickness Across a Tooth Measurement
        GearGeoCalMRoller(o_Gear)          'Tooth Thickness Between Rollers Measurement

        'Usercode...........................................................................................................
        If tco_Line1EndPoint IsNot Nothing Then
            ' tco_Line1EndPoint holds the last point of whichever connecting line was built last
            ' (foot, foot-to-base or tip). Nothing is added when none was built.
            o_Gear.tc_first.Add(tco_Line1EndPoint)
        End If

        Return True
        '................................................
    End Function

    '19.05.2010 scale

    ''' <summary>
    ''' Gear Geometrie point line arc rechnung 
    ''' , ohne Zahnauflage
    ''' </summary>
    ''' <param name="po_Gear">
    ''' vome Typ Gears_obj (Referenceparamter)
    ''' Dimension Einheit[mm]
    ''' </param>
    ''' <param name="d_Scale">once Vergrösserung - Verkleinerung</param>
    ''' <returns>Benutzt </returns>
    Private Function GearGeoCalScale(ByRef po_Gear As gears_obj, Optional ByVal d_Scale As Double = 1) As Boolean

        ' A scale of 0 is treated like 1 and leaves everything unchanged. Scaling works in place,
        ' so a second call multiplies again. Angles and tangent vectors are left as they are,
        ' since they do not depend on size.
        If d_Scale = 0 Or d_Scale = 1 Then
            Return True
        End If

        'point
        po_Gear.d_ArcFRadius = po_Gear.d_ArcFRadius * d_Scale
        po_Gear.d_ArcFRRadius = po_Gear.d_ArcFRRadius * d_Scale
        po_Gear.d_ArcKRRadius = po_Gear.d_ArcKRRadius * d_Scale
        po_Gear.d_ArcKRadius = po_Gear.d_ArcKRadius * d_Scale
        po_Gear.d_ArcKVRadius = po_Gear.d_ArcKVRadius * d_Scale
        po_Gear.d_TMRollerRadius = po_Gear.d_TMRollerRadius * d_Scale

        'point3d vector3d
        po_Gear.o_ArcFCenter.x = po_Gear.o_ArcFCenter.x * d_Scale
        po_Gear.o_ArcFCenter.y = po_Gear.o_ArcFCenter.y * d_Scale
        po_Gear.o_ArcFCenter.z = po_Gear.o_ArcFCenter.z * d_Scale
        po_Gear.o_ArcFRCenter.x = po_Gear.o_ArcFRCenter.x * d_Scale
        po_Gear.o_ArcFRCenter.y = po_Gear.o_ArcFRCenter.y * d_Scale
        po_Gear.o_ArcFRCenter.z = po_Gear.o_ArcFRCenter.z * d_Scale
        po_Gear.o_ArcKRCenter.x = po_Gear.o_ArcKRCenter.x * d_Scale
        po_Gear.o_ArcKRCenter.y = po_Gear.o_ArcKRCenter.y * d_Scale
        po_Gear.o_ArcKRCenter.z = po_Gear.o_ArcKRCenter.z * d_Scale
        po_Gear.o_ArcKCenter.x = po_Gear.o_ArcKCenter.x * d_Scale
        po_Gear.o_ArcKCenter.y = po_Gear.o_ArcKCenter.y * d_Scale
        po_Gear.o_ArcKCenter.z = po_Gear.o_ArcKCenter.z * d_Scale
        po_Gear.o_ArcKVCenter.x = po_Gear.o_ArcKVCenter.x * d_Scale
        po_Gear.o_ArcKVCenter.y = po_Gear.o_ArcKVCenter.y * d_Scale
        po_Gear.o_ArcKVCenter.z = po_Gear.o_ArcKVCenter.z * d_Scale
        po_Gear.o_TMRollerPoint1.x = po_Gear.o_TMRollerPoint1.x * d_Scale
        po_Gear.o_TMRollerPoint1.y = po_Gear.o_TMRollerPoint1.y * d_Scale
        po_Gear.o_TMRollerPoint1.z = po_Gear.o_TMRollerPoint1.z * d_Scale
        po_Gear.o_TMRollerPoint2.x = po_Gear.o_TMRollerPoint2.x * d_Scale
        po_Gear.o_TMRollerPoint2.y = po_Gear.o_TMRollerPoint2.y * d_Scale
        po_Gear.o_TMRollerPoint2.z = po_Gear.o_TMRollerPoint2.z * d_Scale

        'P(z) point_vector   line_arc
        'tco_LineFF Line1
        Dim I_Length As Integer
        I_Length = po_Gear.tco_LineFFList.Count - 1
        For z As Integer = 0 To I_Length
            'p(x),p(y),p(z)
            po_Gear.tco_LineFFList(z).P.x = po_Gear.tco_LineFFList(z).P.x * d_Scale
            po_Gear.tco_LineFFList(z).P.y = po_Gear.tco_LineFFList(z).P.y * d_Scale
            po_Gear.tco_LineFFList(z).P.z = po_Gear.tco_LineFFList(z).P.z * d_Scale
        Next

        'tco_LineFL Line2
        I_Length = po_Gear.tco_LineFLList.Count - 1
        For z As Integer = 0 To I_Length
            'p(x),p(y),p(z)
            po_Gear.tco_LineFLList(z).P.x = po_Gear.tco_LineFLList(z).P.x * d_Scale
            po_Gear.tco_LineFLList(z).P.y = po_Gear.tco_LineFLList(z).P.y * d_Scale
            po_Gear.tco_LineFLList(z).P.z = po_Gear.tco_LineFLList(z).P.z * d_Scale
        Next

        'tco_EvoluteList evolvent
        I_Length = po_Gear.tco_EvoluteList.Count - 1
        For z As Integer = 0 To I_Length
            'p(x),p(y),p(z)
            po_Gear.tco_EvoluteList(z).P.x = po_Gear.tco_EvoluteList(z).P.x * d_Scale
            po_Gear.tco_EvoluteList(z).P.y = po_Gear.tco_EvoluteList(z).P.y * d_Scale
            po_Gear.tco_EvoluteList(z).P.z = po_Gear.tco_EvoluteList(z).P.z * d_Scale
        Next

        'tco_LineKF LineKopfX
        I_Length = po_Gear.tco_LineKFList.Count - 1
        For z As Integer = 0 To I_Length
            'p(x),p(y),p(z)
            po_Gear.tco_LineKFList(z).P.x = po_Gear.tco_LineKFList(z).P.x * d_Scale
            po_Gear.tco_LineKFList(z).P.y = po_Gear.tco_LineKFList(z).P.y * d_Scale
            po_Gear.tco_LineKFList(z).P.z = po_Gear.tco_LineKFList(z).P.z * d_Scale
        Next

        'tco_TMAcrossTeethList Tooth Thickness Across a Tooth Measurement
        I_Length = po_Gear.tco_TMAcrossTeethList.Count - 1
        For z As Integer = 0 To I_Length
            'p(x),p(y),p(z)
            po_Gear.tco_TMAcrossTeethList(z).P.x = po_Gear.tco_TMAcrossTeethList(z).P.x * d_Scale
            po_Gear.tco_TMAcrossTeethList(z).P.y = po_Gear.tco_TMAcrossTeethList(z).P.y * d_Scale
            po_Gear.tco_TMAcrossTeethList(z).P.z = po_Gear.tco_TMAcrossTeethList(z).P.z * d_Scale
        Next

        'tco_first Debuggen hilfe
        I_Length = po_Gear.tc_first.Count - 1
        For z As Integer = 0 To I_Length
            'p(x),p(y),p(z)
            po_Gear.tc_first(z).P.x = po_Gear.tc_first(z).P.x * d_Scale
            po_Gear.tc_first(z).P.y = po_Gear.tc_first(z).P.y * d_Scale
            po_Gear.tc_first(z).P.z = po_Gear.tc_first(z).P.z * d_Scale
        Next

        Return True
        '................................................
    End Function

    '22.08.03
    Private Sub GearGeoPGet(ByRef po_Gear As gears_obj)

        ' The keys read here must match those written in GearGeoPPut, because GearGeoCal writes,
        ' recalculates and reads back relying on that pairing.
        po_Gear.P.b_Status = ParaStatus()

        po_Gear.P.i_GStd = ValGetInt("gstd")                              'Gear Standart
        po_Gear.P.d_NRTol = ValGetDbl("nrtol")                            'Newton-Rahmson Tolerance
        po_Gear.P.d_y = ValGetDbl("y")                                     'Evolventenlage
        po_Gear.P.d_c = ValGetDbl("c")                                     'Ritzlage
        po_Gear.P.d_k = ValGetDbl("k")                                     'Ritzradius
        po_Gear.P.i_NoT = ValGetInt("not")                                'Number of Teeth span over diameter
        po_Gear.P.i_EvGeo = ValGetInt("evgeo")                            'Evolute Geometry 0 = standart involute; 1 = roller cutter
        po_Gear.P.d_EvTol = ValGetDbl("evtol")                            'Evolvente tolerance
        po_Gear.P.s_FigureName = ValGetStdStr("figurename")               'Figure Name
        po_Gear.P.d_XCentre = ValGetDbl("xcentre")                        'Figure-Drawing Start Point x Coordinate
        po_Gear.P.d_YCentre = ValGetDbl("ycentre")                        'Figure-Drawing Start Point y Coordinate
        po_Gear.P.d_Angle = ValGetDbl("angle")                            'Zahnradwinkelposition
        po_Gear.P.s_GP = ValGetStdStr("gp")                               'Group Primary
        po_Gear.P.i_GT = ValGetInt("gt")                            'Gear Type: 0 = external wheel; 1 = internal wheel
        po_Gear.P.d_m = ValGetDbl("m")                            'Module
        po_Gear.P.d_z = ValGetDbl("z")                            'Number of Teeth
        po_Gear.P.d_d = ValGetDbl("d")                            'Reference Diameter
        po_Gear.P.d_a = ValGetDbl("a")                            'Reference Pressure angle
        po_Gear.P.d_db = ValGetDbl("db")                            'Base Dyameter

        po_Gear.P.s_GPV = ValGetStdStr("gpv")                             'Group Profile Deviation for rack
        po_Gear.P.d_v = ValGetDbl("v")                                    'Fuss profile deviation in [um]
        po_Gear.P.d_x = ValGetDbl("x")                  'Profile Shift Factor
        po_Gear.P.d_s = ValGetDbl("s")                                    'Tooth Thickness Generating Gear and  large-diameter wheel
        po_Gear.P.d_e = ValGetDbl("e")                                    'Spacewidth Generating Gear and  large-diameter wheel
        po_Gear.P.d_sb = ValGetDbl("sb")                                  'Tooth Thickness on the Base Circle
        po_Gear.P.d_eb = ValGetDbl("eb")                                  'Space Width on the Base Circle

        po_Gear.P.d_zw = ValGetDbl("zw")                                  'Number of span gear
        po_Gear.P.d_w = ValGetDbl("w")                         'Tubal diameter of the two last teeth measured for a tangent measurement(span mesuragment)
        po_Gear.P.d_rd = ValGetDbl("rd")                                  'Roll diameter
        po_Gear.P.d_rdm = ValGetDbl("rdm")                                'Roll diameter over the measurement between tow Rollers
        po_Gear.P.d_rma = ValGetDbl("rma")                                'Roll diameter across the measurement between tow Rollers

        po_Gear.P.s_GPD = ValGetStdStr("gpd")                             'Diameter and rounding radi
        po_Gear.P.d_da = ValGetDbl("da")                            'Tip Circle Diameter
        po_Gear.P.d_df = ValGetDbl("df")                            'Root circle Diameter

        po_Gear.P.s_GPBC = ValGetStdStr("gpbc")                           'Profile Fussundungsbogen TooleCorner
        po_Gear.P.d_dar = ValGetDbl("dar")                          'radius of tooth tip
        po_Gear.P.d_dafd = ValGetDbl("dafd")                        'Tiefe Kopflückeveringerung
        po_Gear.P.d_dafa = ValGetDbl("dafa")                        'ALposit. Kopflückeveringerung
        po_Gear.P.d_dfr = ValGetDbl("dfr")                          'radius of tooth root
        po_Gear.P.d_dffd = ValGetDbl("dffd")    'Tiefe Fußlückeveringerang
        po_Gear.P.d_dffa = ValGetDbl("dffa")    'ALposit. Fuplückeveringerung

        po_Gear.P.d_tzw = ValGetDbl("tzw")                                'Number of tooth span
        po_Gear.P.d_tw = ValGetDbl("tw")                           'Tubal diameter of the two last teeth measured for a tangent measurement(Cordenlengenmessung)

        po_Gear.P.d_trd = ValGetDbl("trd")                                'Roll diameter
        po_Gear.P.d_trdm = ValGetDbl("trdm")                              'Roll diameter over the measurement between tow Rollers
        po_Gear.P.d_trma = ValGetDbl("trma")                              'Roll diameter across the measurement between tow Rollers
        po_Gear.P.d_trdd = ValGetDbl("trdd")              'Roll diameter over denominated wire measurement(drahtmessung)

    End Sub

    '22.08.03
    Private Sub GearGeoPPut(ByRef po_Gear As gears_obj)

        ' Every key written here is read back by GearGeoPGet, so a key added on one side needs its
        ' partner on the other.
        ValPut("gstd", po_Gear.P.i_GStd, False) 'Gear Standart
        ValPut("nrtol", po_Gear.P.d_NRTol, False) 'Newton-Rahmson Tolerance
        ValPut("y", po_Gear.P.d_y, False) 'Profile shift factor
        ValPut("c", po_Gear.P.d_c, False)
        ValPut("k", po_Gear.P.d_k, False) 'Profile shift factor
        ValPut("not", po_Gear.P.i_NoT, False) 'Number of Teeth span over diameter
        ValPut("evgeo", po_Gear.P.i_EvGeo, False)       'Evolute Geometry 0 = standart involute; 1 = roller cutter
        ValPut("evtol", po_Gear.P.d_EvTol, False)       'Evolvente tolerance
        ValPut("figurename", po_Gear.P.s_FigureName, False) 'Figure Name
        ValPut("xcentre", po_Gear.P.d_XCentre, False) 'Figure-Drawing Start Point x Coordinate
        ValPut("ycentre", po_Gear.P.d_YCentre, False) 'Figure-Drawing Start Point y Coordinate
        ValPut("angle", po_Gear.P.d_Angle, False) 'Zahnradwinkelposition
        ValPut("gp", po_Gear.P.s_GP, False) 'Group Primary gear
        ValPut("gt", po_Gear.P.i_GT, False)            'Gear Type: 0 = external wheel; 1 = internal wheel
        ValPut("m", po_Gear.P.d_m, False)            'Module
        ValPut("z", po_Gear.P.d_z, False)            'Number of Teeth
        ValPut("d", po_Gear.P.d_d, False)            'Reference Diameter
        ValPut("a", po_Gear.P.d_a, False)            'Reference Pressure angle
        ValPut("db", po_Gear.P.d_db, False)            'Base Dyameter

        ValPut("gpv", po_Gear.P.s_GPV, False)        'Group Profile Deviation for rack
        ValPut("v", po_Gear.P.d_v, False)                  'Fuss profile deviation in [um]
        ValPut("x", po_Gear.P.d_x, False)         'Profile Shift Factor
        ValPut("s", po_Gear.P.d_s, False)        'Tooth Thickness Generating Gear and  large-diameter wheel
        ValPut("e", po_Gear.P.d_e, False)        'Spacewidth Generating Gear and  large-diameter wheel
        ValPut("sb", po_Gear.P.d_sb, False)       'Tooth Thickness on the Base Circle
        ValPut("eb", po_Gear.P.d_eb, False)      'Space Width on the Base Circle

        ValPut("zw", po_Gear.P.d_zw, False)        'Number of span gear
        ValPut("w", po_Gear.P.d_w, False)            'Tubal diameter of the calculated from chordel length measured for a tangent measurement
        ValPut("rd", po_Gear.P.d_rd, False)            'Roll diameter
        ValPut("rdm", po_Gear.P.d_rdm, False)           'Roll diameter over the measurement between tow Rollers
        ValPut("rma", po_Gear.P.d_rma, False)           'Roll diameter across the measurement between tow Rollers

        ValPut("gpd", po_Gear.P.s_GPD, False)        'Diameter and rounding radi
        ValPut("da", po_Gear.P.d_da, False)        'Tip Circle Diameter
        ValPut("df", po_Gear.P.d_df, False)        'Root circle Diameter

        ValPut("gpbc", po_Gear.P.s_GPBC, False)      'Profile Fussundungsbogen TooleCorner
        ValPut("dar", po_Gear.P.d_dar, False)        'radius of tooth root filllet
        ValPut("dafd", po_Gear.P.d_dafd, False)        'Tiefe Kopflückeveringerung
        ValPut("dafa", po_Gear.P.d_dafa, False)        'ALposit. Kopflückeveringerung
        ValPut("dfr", po_Gear.P.d_dfr, False)        'radius of tooth root
        ValPut("dffd", po_Gear.P.d_dffd, False)      'Tiefe Fußlückeveringerang
        ValPut("dffa", po_Gear.P.d_dffa, False)      'ALposit. Fuplückeveringerung

        ValPut("tzw", po_Gear.P.d_tzw, False)            'Number of tooth span
        ValPut("tw", po_Gear.P.d_tw, False)              'Tubal diameter of the two last teeth measured for a tangent measurement(Cordenlengenmessung)

        ValPut("trd", po_Gear.P.d_trd, False)        'Roll diameter
        ValPut("trdm", po_Gear.P.d_trdm, False)      'Roll diameter over the measurement between tow Rollers
        ValPut("trma", po_Gear.P.d_trma, False)      'Roll diameter across the measurement between tow Rollers
        ValPut("trdd", po_Gear.P.d_trdd, False)      'Roll diameter across the measurement between tow Rollers
    End Sub

    '31.08.03
    '14.06.2005 kontrolle Evolution(Wälzfräsen)
    Private Function Cal_EvPoints(ByRef pc_EvPs As System.Collections.Generic.List(Of Point3d_Vector3d), ByRef pd_db As Double, ByRef pd_tetaStart As Double, ByRef pd_tetaEnd As Double, ByRef pd_EvTol As Double) As Boolean
        Dim d_ff As Double
        Dim d_NR As Double
        Dim d_aak As Double
        Dim d_Laengenfunktion As Double
        Dim d_alpha As Double

        Dim d_xt As Double
        Dim d_yt As Double

        Dim i_PowerA As Integer
        Dim i_PowerB As Integer

        Dim d_Value2 As Double
        Dim d_DZW1 As Double
        Dim d_DZW2 As Double
        Dim d_NR1 As Double
        Dim d_NR2 As Double

        Dim i_Sign As Integer

        Dim tco_pv As Point3d_Vector3d = Nothing

        i_PowerA = Power10(md_NRTol)
        Cal_EvPoints = False

        'Start Punkt
        d_NR = pd_tetaStart

        ' This is the involute of the base circle with roll angle t: x = rb(cos t + t sin t), y =
        ' rb(sin t - t cos t). Its tangent direction is (cos t, sin t), which is stored as the
        ' vector of every point.
        d_xt = pd_db / 2 * Cos(d_NR) + pd_db / 2 * d_NR * Sin(d_NR)
        d_yt = pd_db / 2 * Sin(d_NR) - pd_db / 2 * d_NR * Cos(d_NR)
        tco_pv = New Point3d_Vector3d(New Point3d(d_xt, d_yt, 0), UnitVector(New Vector3d(Cos(d_NR), Sin(d_NR), 0)))
        pc_EvPs.Add(tco_pv)
        Dim i_counter As Integer = pc_EvPs.Count

        ' d_NR is reset to 0 only for the loop test; d_xt and d_yt still hold the start point. If
        ' pd_tetaEnd is 0 or negative the loop never runs and the list holds just the start and
        ' end points.
        d_NR = 0                                'Newtontheta (pd_tetaStart auf angrenzenden Grundkreispunkt = 0)
        d_Laengenfunktion = 0                   'Newtontheta (pd_tetaStart auf angrenzenden Grundkreispunkt = 0)
        Dim i As Integer = 0

        'Verlängerungspunkte
        'Vorlängerung auf Grundkreis
        'Nachlängerung auf Aupssenkreis
        While d_NR < pd_tetaEnd
            'Newtontheta
            If i <> 0 Then
                ' From the second point on, the guess is the previous roll angle scaled by
                ' (2i+1)/(2i), for example 1.5 times for i = 1, instead of repeating the bracket
                ' search.
                d_Laengenfunktion = (2 * i + 1) / (2 * i) * d_NR 'Verlängerungspunkt Funktion
            Else
                If pd_EvTol / (pd_db / 2) < 1 Then
                    ' ArcCos(1 - tol/rb) is the half angle of a chord whose height above the arc
                    ' equals tol, and a fifth of it is the search step. With tol = 0.01 and rb =
                    ' 25 that is about 0.0283 rad, giving a step of about 0.0057 rad. A tolerance
                    ' at or above rb falls back to one degree.
                    d_alpha = 0.2 * ArcCos(1 - (pd_EvTol / (pd_db / 2))) 'Änderung siehe part_DxfA_gear 14.06.2005
                Else
                    d_alpha = DegToRad(1)
                End If

                d_ff = -d_xt * Sin(d_Laengenfunktion) + d_yt * Cos(d_Laengenfunktion) + pd_db / 2 * d_Laengenfunktion - pd_EvTol

                i_Sign = Sgn(d_ff)
                ' This steps from 0 by d_alpha until d_ff changes sign. While Power10 of the step
                ' is above that of md_NRTol, a sign change sends the search back to the last point
                ' before it, with the step taken from xPercent. The loop ends on a sign change
                ' once that condition no longer holds.
                Do
                    d_NR1 = d_Laengenfunktion
                    d_DZW1 = d_ff
                    d_Laengenfunktion = d_Laengenfunktion + d_alpha
                    d_ff = -d_xt * Sin(d_Laengenfunktion) + d_yt * Cos(d_Laengenfunktion) + pd_db / 2 * d_Laengenfunktion - pd_EvTol
                    d_NR2 = d_Laengenfunktion
                    d_DZW2 = d_ff

                    i_PowerB = Power10(d_alpha)

                    If i_Sign <> Sgn(d_ff) Then
                        If Cal_EvPoints = True Then
                            Cal_EvPoints = False
                        End If
                    End If

                    If i_PowerA < i_PowerB AndAlso i_Sign <> Sgn(d_ff) Then
                        d_alpha = Abs(xPercent(d_NR2 - d_NR1, 1))
                        d_Laengenfunktion = d_NR1
                        d_ff = d_DZW1
                    End If

                Loop While i_Sign = Sgn(d_ff)

                ' d_Value2 is never assigned, so it is 0. The bracket d_NR1..d_NR2 is therefore
                ' interpolated for the zero of d_ff, which becomes the starting guess for the
                ' Newton loop below.
                d_Laengenfunktion = InverseInterpolation(d_NR1, d_DZW1, d_NR2, d_DZW2, d_Value2) 'zero break S. 801
            End If

            'Berechnung von Laengenfunktion NR_t durch Newton-Rahmson Verfahren  
            d_ff = 1
            ' There is no iteration limit. The loop ends only when |d_ff| <= md_NRTol or d_ff
            ' turns NaN, so md_NRTol must be positive.
            While Abs(d_ff) > md_NRTol
                'durch Newton-Rahmson Verfahren wird Wert d_Laengenfunktion berechnet
                d_ff = -d_xt * Sin(d_Laengenfunktion) + d_yt * Cos(d_Laengenfunktion) + pd_db / 2 * d_Laengenfunktion - pd_EvTol
                d_aak = -d_xt * Cos(d_Laengenfunktion) - d_yt * Sin(d_Laengenfunktion) + pd_db / 2
                d_Laengenfunktion = d_Laengenfunktion - d_ff / d_aak
            End While

            'Berechnung letzte Halbmesser (Newton)
            d_ff = 1
            ' The initial guess is (2i+2)/(2i+1) times the solved value; for i = 0 that is twice
            ' it.
            d_NR = (2 * i + 2) / (2 * i + 1) * d_Laengenfunktion
            While Abs(d_ff) > md_NRTol
                d_ff = pd_db / 2 * Sin(d_NR) * (1 - d_NR * Tan(d_Laengenfunktion)) - pd_db / 2 * Cos(d_NR) * (d_NR + Tan(d_Laengenfunktion)) - d_yt + d_xt * Tan(d_Laengenfunktion)
                d_aak = pd_db / 2 * d_NR * (Sin(d_NR) - Tan(d_Laengenfunktion) * Cos(d_NR))
                d_NR = d_NR - d_ff / d_aak
            End While

            d_xt = pd_db / 2 * Cos(d_NR) + pd_db / 2 * d_NR * Sin(d_NR)
            d_yt = pd_db / 2 * Sin(d_NR) - pd_db / 2 * d_NR * Cos(d_NR)

            ' A point past pd_tetaEnd is dropped, and the end point added below at exactly
            ' pd_tetaEnd closes the list instead. The list therefore always begins at pd_tetaStart
            ' and ends at pd_tetaEnd.
            If d_NR > pd_tetaEnd Then
                Exit While
            End If

            i += 1

            tco_pv = New Point3d_Vector3d(New Point3d(d_xt, d_yt, 0), UnitVector(New Vector3d(Cos(d_NR), Sin(d_NR), 0)))
            pc_EvPs.Add(tco_pv)
            i_counter = pc_EvPs.Count
        End While

        'End punkt
        d_NR = pd_tetaEnd
        d_xt = pd_db / 2 * Cos(d_NR) + pd_db / 2 * d_NR * Sin(d_NR)
        d_yt = pd_db / 2 * Sin(d_NR) - pd_db / 2 * d_NR * Cos(d_NR)
        tco_pv = New Point3d_Vector3d(New Point3d(d_xt, d_yt, 0), UnitVector(New Vector3d(Cos(d_NR), Sin(d_NR), 0)))
        pc_EvPs.Add(tco_pv)
        i_counter = pc_EvPs.Count

        Cal_EvPoints = True
    End Function

    Private Function GearGeoCalMAcrossTeeth(ByRef po_Gear As gears_obj) As Boolean
        'Variable nicht übernommen
        'd_tkthex     Tooth Thickness Across a Tooth (old version)
        'externes_ui nur durch rad_ext möglich geändert aus x in d 28.08.2003.
        'x=externer Achsabstand auf fuÃŸrundung (paralle übertragung) Achsabstand
        'd=Radius in Rundungspunkt + auf auf der Anliegenden Geraden.
        If md_tzw = 0 Or md_tw = 0 Then
            Return True
        End If

        Dim d_ff As Double
        Dim d_Angle As Double

        'Arbeite.....................................................
        Dim d_r1 As Double                      'Kreisstück
        Dim d_r2 As Double                      'Evolventsist

        If mi_GT = 0 Then
            d_r1 = md_df
            d_r2 = md_da
            d_Angle = md_sb / md_db
            d_ff = md_eb / md_db

            'Zahndickenüberbrückung
            If md_df <= md_db Then 'kraus eingreifen
                ' This is the other leg of a right triangle with the circle radius as hypotenuse
                ' and md_tw/2 as the first leg. For example, radius 13 and md_tw 10 give 12. md_tw
                ' must not exceed the diameter or Sqrt returns NaN. The smaller of root and base
                ' circle is used.
                d_r1 = Sqrt((md_df / 2) ^ 2 - (md_tw / 2) ^ 2)
            Else
                d_r1 = Sqrt((md_db / 2) ^ 2 - (md_tw / 2) ^ 2)
            End If
            d_r2 = Sqrt((md_da / 2) ^ 2 - (md_tw / 2) ^ 2)
        Else
            If md_da <= md_db Then
                d_r1 = Sqrt((md_da / 2) ^ 2 - (md_tw / 2) ^ 2)
            Else
                d_r1 = Sqrt((md_db / 2) ^ 2 - (md_tw / 2) ^ 2)
            End If
            d_r2 = Sqrt((md_df / 2) ^ 2 - (md_tw / 2) ^ 2)
        End If

        Dim d_pr1 As New Point3d(0, 0, 0)
        Dim d_pr1m As New Point3d(0, 0, 0)
        Dim d_pw150 As New Point3d(0, 0, 0)    '106.08.2003

        Dim d_pr1ev As New Point3d(0, 0, 0)

        Dim d_vr1m As New Vector3d(0, 0, 0)    '06.08.2003
        Dim d_vr1a As New Vector3d(0, 0, 0)    '06.08.2003
        Dim d_vectorSpace As New Vector3d(0, 0, 0)
        Dim d_vectorSpaceTop As New Vector3d(0, 0, 0)
        Dim d_v1rm As New Vector3d(0, 0, 0)
        Dim d_v1ra As New Vector3d(0, 0, 0)
        Dim d_vekuk As New Vector3d(0, 0, 0)
        Dim d_vekuo As New Vector3d(0, 0, 0)

        ' Even spans build the points along d_Angle, which for internal gears is still 0 here,
        ' while odd spans always use sb/db. The angle stored on the object is replaced afterwards,
        ' so it need not match the direction of the points.
        If IsEvenWholeNumber(md_tzw) = True Then   'tzw even Zahnweitenmessung 
            d_pw150 = New Point3d(md_tw / 2 * Cos(d_Angle), md_tw / 2 * Sin(d_Angle), 0) 'Abstand bis tw
            d_pr1 = New Point3d(d_r1 * Cos(d_Angle), d_r1 * Sin(d_Angle), 0)      'Abstand bis Kreis von Zahnkreisstuek
            d_pr1m = New Point3d(d_r2 * Cos(d_Angle), d_r2 * Sin(d_Angle), 0) 'Abstand bis Kreis Evolvente mit der Zahndicke (Zmittel)
            If mi_GT = 0 Then
                d_Angle = md_sb / md_db
            Else
                d_Angle = -(md_eb / md_db)
            End If

        Else    'tzv uneven jumpspann/Zahnweitenmessung
            d_pw150 = New Point3d(md_tw / 2 * Cos(md_sb / md_db), md_tw / 2 * Sin(md_sb / md_db), 0) 'top diameter tw
            d_pr1 = New Point3d(d_r1 * Cos(md_sb / md_db), d_r1 * Sin(md_sb / md_db), 0)      'Abstand bis Kreis von Zahnkreisstuek
            d_pr1m = New Point3d(d_r2 * Cos(md_sb / md_db), d_r2 * Sin(md_sb / md_db), 0) 'Abstand bis Kreis Evolvente mit der Zahndicke (Zmittel)

            If mi_GT = 0 Then
                d_Angle = -(md_sb / md_db)
            Else
                d_Angle = md_eb / md_db
            End If
        End If

        po_Gear.d_TMAcrossTeethAngle = d_Angle
        d_vr1m = New Vector3d(d_pw150, d_pr1)
        d_vr1a = New Vector3d(d_pw150, d_pr1m)
        d_pr1ev = New Point3d(0, 0, 1)
        d_vectorSpace = New Vector3d(d_pw150, d_pr1ev)
        d_v1rm = d_vr1m ^ d_vectorSpace

        d_pr1ev = New Point3d(0, 0, -1)
        d_vectorSpace = New Vector3d(d_pw150, d_pr1ev)
        d_v1ra = d_vr1m ^ d_vectorSpace

        d_vekuk = d_v1rm + d_vr1a
        d_vekuo = d_v1ra + d_vr1a
        d_vectorSpaceTop = d_v1rm + d_vr1m
        d_vectorSpace = d_v1ra + d_vr1m

        Dim tco_pv As Point3d_Vector3d = Nothing
        ' The point order differs between external and internal gears, so anything reading
        ' tco_TMAcrossTeethList by index must follow it.
        If mi_GT = 0 Then                       'außen verzahnung
            tco_pv = New Point3d_Vector3d(New Point3d(d_vekuk.x, d_vekuk.y, d_vekuk.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            Dim i_counter As Integer = po_Gear.tco_TMAcrossTeethList.Count

            tco_pv = New Point3d_Vector3d(New Point3d(d_vectorSpaceTop.x, d_vectorSpaceTop.y, d_vectorSpaceTop.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            i_counter = po_Gear.tco_TMAcrossTeethList.Count

            tco_pv = New Point3d_Vector3d(New Point3d(d_vectorSpace.x, d_vectorSpace.y, d_vectorSpace.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            i_counter = po_Gear.tco_TMAcrossTeethList.Count

            tco_pv = New Point3d_Vector3d(New Point3d(d_vekuo.x, d_vekuo.y, d_vekuo.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            i_counter = po_Gear.tco_TMAcrossTeethList.Count

        Else                                    'innen verzahnung
            tco_pv = New Point3d_Vector3d(New Point3d(d_vectorSpaceTop.x, d_vectorSpaceTop.y, d_vectorSpaceTop.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            Dim i_counter As Integer = po_Gear.tco_TMAcrossTeethList.Count

            tco_pv = New Point3d_Vector3d(New Point3d(d_vekuk.x, d_vekuk.y, d_vekuk.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            i_counter = po_Gear.tco_TMAcrossTeethList.Count

            tco_pv = New Point3d_Vector3d(New Point3d(d_vekuo.x, d_vekuo.y, d_vekuo.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            i_counter = po_Gear.tco_TMAcrossTeethList.Count

            tco_pv = New Point3d_Vector3d(New Point3d(d_vectorSpace.x, d_vectorSpace.y, d_vectorSpace.z), New Vector3d(0, 0, 0))
            po_Gear.tco_TMAcrossTeethList.Add(tco_pv)
            i_counter = po_Gear.tco_TMAcrossTeethList.Count

        End If

        Return True
    End Function

#End Region '********************************************************************************************************************************************************************

End Class
