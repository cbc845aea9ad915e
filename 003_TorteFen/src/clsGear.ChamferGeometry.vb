' Computes the tip and root rounding and chamfer geometry of an involute gear tooth, as partial
' members of clsGear. BlendChamferBaseLimits collects the admissible maxima: the largest tip and
' root radius, the largest chamfer depths, and, for a depth inside its maximum, the range of
' chamfer angles. Cal_dar, Cal_dfr, Cal_daf and Cal_dff then place one chosen radius or chamfer,
' giving centres and contact points. Each root search uses the same pattern: a coarse scan for a
' sign change with a shrinking step, an InverseInterpolation start value, and Newton-Raphson down
' to the NRTolCorrection tolerance. Every result goes back through ByRef parameters, and every
' function returns True on every path.
Option Explicit On

Imports VectorMath.clsMatrix_double
Imports PepsAPI

Partial Class clsGear

#Region "Calculation of blending_diameter_limits_for_chamfers_or_fillets_and_root_lens"
    ''' <summary>
    ''' Fills every limit through ByRef outputs and has no failure path. The depth-dependent angle
    ''' ranges need a depth inside its own maximum, so each depth maximum is computed first and then
    ''' used as the gate for the matching angle call.
    ''' </summary>
    Private Function BlendChamferBaseLimits(ByRef pd_LdarMax As Double, ByRef pd_LdfrMax As Double,
                              ByRef pd_LdafdMax As Double, ByRef pd_LdffdMax As Double,
                              ByRef pd_LdafaMin As Double, ByRef pd_LdafaMax As Double,
                              ByRef pd_LdffaMin As Double, ByRef pd_LdffaMax As Double,
                              ByRef pd_dafd As Double, ByRef pd_dffd As Double,
                              ByRef pd_db As Double, ByRef pd_sb As Double,
                              ByRef pd_eb As Double, ByRef pd_da As Double,
                              ByRef pd_df As Double) As Boolean
        'Purpose(Optional) : Surfing the limits for "dar_max, dfr_max, dafd_max, dffd_max, dafa_max, dffa_max".
        Call Cal_dar_limit(pd_db, pd_sb, pd_da, pd_df, pd_LdarMax)
        Call Cal_dfr_limit(pd_db, pd_eb, pd_da, pd_df, pd_LdfrMax)

        Call Cal_dafd_Limit(pd_LdafdMax, pd_db, pd_sb, pd_da)
        ' The angle range is only computed for a tip chamfer depth strictly between 0 and its
        ' maximum. Otherwise pd_LdafaMin and pd_LdafaMax keep whatever values the caller passed
        ' in.
        If 0 < pd_dafd And pd_dafd < pd_LdafdMax Then
            Call Cal_dafa_Limits(pd_db, pd_sb, pd_da, pd_df,
                                   pd_dafd, pd_LdafaMin, pd_LdafaMax)
        End If
        Call Cal_dffd_Limit(pd_LdffdMax, pd_db, pd_eb, pd_df)
        ' This mirrors the tip case for the root. A depth of 0 or one at or above pd_LdffdMax
        ' leaves pd_LdffaMin and pd_LdffaMax unchanged.
        If 0 < pd_dffd And pd_dffd < pd_LdffdMax Then
            Call Cal_dffa_Limits(pd_db, pd_eb, pd_da, pd_df,
                                       pd_dffd, pd_LdffaMin, pd_LdffaMax)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Finds the largest tip rounding radius, returned in pd_r. It scans r upward from 0 until g(r)
    ''' = R² − (db/2)² − f_r² changes sign, where R = da/2 − r. It then refines that bracket with
    ''' Newton-Raphson. The scan can also stop at the analytic bound pd_r_upper when R falls to the
    ''' base radius or when r passes the bound.
    ''' </summary>
    Private Function Cal_dar_limit(ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_r As Double) As Boolean
        Dim pd_Radius As Double, pd_delta As Double, pd_f_r As Double, pd_f_r_dash As Double, pd_delta_r As Double, pd_delta_f As Double, pd_f_start As Double
        Dim pd_delta_r_start As Double, pd_f_r_start As Double, pd_delta_r_end As Double, pd_f_r_end As Double
        Dim pd_r_upper As Double, pd_f_upper As Double, pd_evolvente_sb As Double, pd_tempdecp As Double, pd_decp As Double, pd_tolerance As Double
        Dim pi_tempSign As Integer, pi_decp As Integer, pi_tempdecp As Integer
        Dim pb_ItrFlag As Boolean

        ''Calculation of tolerance and intial increment factor
        pd_tolerance = NRTolCorrection((pd_db / 2) ^ 2)
        pd_tempdecp = 1
        ' This Power10 of the tolerance is the threshold that decides when the scan step is small
        ' enough to stop refining.
        pi_tempdecp = Power10(pd_tolerance)
        pb_ItrFlag = False

        ' This is the roll parameter sqrt((d/db)² − 1) at the root diameter. It is taken as 0 when
        ' the root lies on or inside the base circle.
        If pd_df <= pd_db Then
            pd_delta_f = 0
        Else
            pd_delta_f = Math.Sqrt((pd_df / pd_db) ^ 2 - 1)
        End If
        pd_f_upper = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)

        ''Taking greatest starting value of r
        pd_evolvente_sb = pd_sb / pd_db
        pd_f_start = pd_evolvente_sb
        ' sb/db replaces the root roll value only when it lies strictly between the roll values at
        ' the root and the tip. Example: da=100, db=90, df=80, sb=9 gives a root value of 0 and a
        ' tip value of 0.4843, so 0.1 is used.
        If (pd_delta_f < pd_f_start) And (pd_f_start < pd_f_upper) Then
            pd_delta_f = pd_f_start
        End If
        ''Upper limit of r
        pd_r_upper = ((pd_da / 2) ^ 2 - (pd_db / 2) ^ 2 - (pd_db / 2 * pd_delta_f) ^ 2) / (pd_da - pd_db * pd_delta_f)

        ' With the example values, pd_r_upper = (2500 − 2025 − 4.5²)/(100 − 9) ≈ 4.997.
        ' pd_f_r_dash is still 0 when it is handed to InverseInterpolation after the scan.
        pd_f_r_dash = 0
        pd_r = 0

        ' The coarse scan starts with a step of 1 in the same length unit as the diameters.
        pd_delta_r = 1

        ' g(0) sets the reference sign. With the example values, R=50, δ=0.9 and f_r≈24.80, so
        ' g≈475 − 614.8 ≈ −140.
        pd_Radius = pd_da / 2 - pd_r
        pd_delta = pd_db / (2 * pd_Radius)
        pd_f_r = pd_db / 2 * (ArcCos(pd_delta) + pd_evolvente_sb) - pd_r
        pd_decp = pd_Radius ^ 2 - (pd_db / 2) ^ 2 - pd_f_r ^ 2
        pi_tempSign = Sgn(pd_decp)
        Do
            pd_delta_r_start = pd_r
            pd_f_r_start = pd_decp
            pd_r = pd_r + pd_delta_r
            ' Once R = da/2 − r reaches db/2, the ArcCos argument would be 1 or more. The first
            ' time this happens, r is pulled back just below pd_r_upper and the scan goes on. A
            ' second time, while the flag is still set, it returns pd_r_upper.
            If pd_db / (2 * (pd_da / 2 - pd_r)) >= 1 Then
                If pb_ItrFlag = True Then
                    pd_r = pd_r_upper
                    Return True
                Else
                    pb_ItrFlag = True
                    ' pd_tempdecp is never reassigned from 1, so the pull-back distance is
                    ' xPercent(pd_r_upper, pd_tolerance) alone.
                    pd_r = pd_r_upper + (xPercent(pd_r_upper, pd_tolerance) * pd_tempdecp) * -1
                End If
            End If
            pd_Radius = pd_da / 2 - pd_r
            pd_delta = pd_db / (2 * pd_Radius)
            pd_f_r = pd_db / 2 * (ArcCos(pd_delta) + pd_evolvente_sb) - pd_r
            pd_decp = pd_Radius ^ 2 - (pd_db / 2) ^ 2 - pd_f_r ^ 2
            pd_delta_r_end = pd_r
            pd_f_r_end = pd_decp
            ' Stepping past a positive pd_r_upper is handled the same way as the base-circle case:
            ' the first time it pulls back, the second time it returns the bound.
            If ((pd_r_upper < pd_r) And (0 < pd_r_upper)) Then
                If pb_ItrFlag = True Then
                    pd_r = pd_r_upper
                    Return True
                Else
                    pb_ItrFlag = True
                    pd_r = pd_r_upper + (xPercent(pd_r_upper, pd_tolerance) * pd_tempdecp) * -1
                End If
            End If

            pi_decp = Power10(pd_delta_r)
            ' Finding a sign change clears the limit flag, so a later limit hit counts as a first
            ' hit again.
            If pi_tempSign <> Sgn(pd_decp) And pb_ItrFlag = True Then
                pb_ItrFlag = False
            End If
            ' While the step's Power10 still exceeds the tolerance's, a sign change does not end
            ' the scan. The step shrinks to xPercent of the last interval and r and g go back to
            ' the bracket start. Because g then has its old sign again, the loop keeps running and
            ' re-scans the bracket more finely.
            If pi_tempdecp < pi_decp And pi_tempSign <> Sgn(pd_decp) Then
                pd_delta_r = pd_tempdecp * Math.Abs(xPercent(pd_delta_r_end - pd_delta_r_start, 1))
                pd_r = pd_delta_r_start
                pd_decp = pd_f_r_start
            End If
        Loop Until pi_tempSign <> Sgn(pd_decp)
        ' The last step now brackets the sign change between pd_delta_r_start and pd_delta_r_end.
        ' Interpolating between them gives the Newton start value.
        pd_r = InverseInterpolation(pd_delta_r_start, pd_f_r_start, pd_delta_r_end, pd_f_r_end, pd_f_r_dash)
        ' Setting this to 1 only forces the first Newton pass. It assumes the tolerance is below
        ' 1.
        pd_decp = 1
        Do While Math.Abs(pd_decp) > pd_tolerance
            pd_Radius = pd_da / 2 - pd_r
            pd_delta = pd_db / (2 * pd_Radius)
            pd_f_r = pd_db / 2 * (ArcCos(pd_delta) + pd_evolvente_sb) - pd_r
            pd_decp = pd_Radius ^ 2 - (pd_db / 2) ^ 2 - pd_f_r ^ 2
            ' This is the exact dg/dr. With dR/dr = −1 and d(ArcCos(rb/R))/dr =
            ' −rb/(R²·sqrt(1−δ²)), it becomes −2R + 2f_r·(rb²/(sqrt(1−δ²)·R²) + 1).
            pd_f_r_dash = -2 * pd_Radius + 2 * pd_f_r * (((pd_db / 2) ^ 2 / (Math.Sqrt(1 - pd_delta ^ 2) * pd_Radius ^ 2)) + 1)
            pd_r = pd_r - pd_decp / pd_f_r_dash
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Finds the largest root rounding radius, returned in pd_r, with the same scan-and-Newton
    ''' scheme as Cal_dar_limit. Here R = df/2 + r grows with r, and eb/db enters with the opposite
    ''' sign. If the start radius leaves R at or inside the base circle, no search runs and the
    ''' start value is returned.
    ''' </summary>
    Private Function Cal_dfr_limit(ByRef pd_db As Double, ByRef pd_eb As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_r As Double) As Boolean
        Dim pd_Radius As Double, pd_delta As Double, pd_f_r As Double, pd_f_r_dash As Double, pd_delta_r As Double, pd_delta_f As Double, pd_f_start As Double
        Dim pd_delta_r_start As Double, pd_f_r_start As Double, pd_delta_r_end As Double, pd_f_r_end As Double
        Dim pd_r_upper As Double, pd_f_upper As Double, pd_evolvente_eb As Double, pd_tempdecp As Double, pd_decp As Double, pd_tolerance As Double
        Dim pi_tempSign As Integer, pi_decp As Integer, pi_tempdecp As Integer
        Dim pb_ItrFlag As Boolean

        ''Calculation of tolerance and intial increment factor
        pd_tolerance = NRTolCorrection((pd_db / 2) ^ 2)
        pd_tempdecp = 1
        pi_tempdecp = Power10(pd_tolerance)
        pb_ItrFlag = False

        pd_f_upper = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)
        If pd_df < pd_db Then
            pd_delta_f = 0
        Else
            pd_delta_f = Math.Sqrt((pd_df / pd_db) ^ 2 - 1)
        End If
        ''Taking smallest starting value of r
        pd_evolvente_eb = pd_eb / pd_db
        pd_f_start = pd_evolvente_eb
        ' The upper roll bound is tied to eb/db only when the root lies outside the base circle
        ' and eb/db falls between the root and tip roll values.
        If (pd_f_start < pd_f_upper) And (pd_f_start > pd_delta_f And pd_delta_f > 0) Then
            pd_f_upper = xPercent(pd_f_start, 99.9)
        End If
        ''Upper limit of r
        pd_r_upper = Math.Abs(((pd_db / 2) ^ 2 - (pd_df / 2) ^ 2 + (pd_db / 2 * pd_f_upper) ^ 2) / (pd_df - pd_db * pd_f_upper)) ''added Abs function as working for internal gears also

        ''start with value of r bigger than normal dar_max
        If pd_df < pd_db Then
            ' For a root inside the base circle, the start r satisfies r/(df/2 + r) = sin(eb/db).
            ' Example: df=80, eb/db=0.1 gives r ≈ 80·0.0998/(2·0.9002) ≈ 4.436.
            pd_r = pd_df * Math.Sin(pd_evolvente_eb) / (2 * (1 - Math.Sin(pd_evolvente_eb)))
        Else
            ' For a root outside the base circle, the start is derived from pd_r_upper. Example:
            ' df=80, db=90, da=100 gives pd_r_upper = |(2025 − 1600 + 475)/(80 − 43.59)| ≈ 24.72.
            pd_r = xPercent(pd_r_upper, pd_tolerance)
        End If

        ''Check only usefull if pd_r>normal dar_max
        If pd_r + pd_df / 2 > pd_db / 2 Then

            ' Everything below runs only when R = df/2 + r lies outside the base circle. In the
            ' example, R = 44.436 < 45, so the search is skipped and 4.436 is returned unchanged.
            pd_f_r_dash = 0

            pd_delta_r = 1

            ''series begin here
            pd_Radius = pd_df / 2 + pd_r
            ' g(r) = R² − (db/2)² − f_r² with f_r = (db/2)(ArcCos(δ) − eb/db) + r. Its sign at the
            ' start radius is the reference for the scan.
            pd_delta = pd_db / (2 * pd_Radius)
            pd_f_r = pd_db / 2 * (ArcCos(pd_delta) - pd_evolvente_eb) + pd_r
            pd_decp = pd_Radius ^ 2 - (pd_db / 2) ^ 2 - pd_f_r ^ 2
            pi_tempSign = Sgn(pd_decp)
            ' Unlike the tip scan, there is no base-circle guard here. R only grows with r, so
            ' ArcCos keeps a valid argument once the start is outside the base circle.
            Do
                pd_delta_r_start = pd_r
                pd_f_r_start = pd_decp
                pd_r = pd_r + pd_delta_r
                pd_Radius = pd_df / 2 + pd_r
                pd_delta = pd_db / (2 * pd_Radius)
                pd_f_r = pd_db / 2 * (ArcCos(pd_delta) - pd_evolvente_eb) + pd_r
                pd_decp = pd_Radius ^ 2 - (pd_db / 2) ^ 2 - pd_f_r ^ 2
                pd_delta_r_end = pd_r
                pd_f_r_end = pd_decp
                ' Passing pd_r_upper pulls back once and returns the bound on a second hit, as in
                ' the tip search.
                If ((pd_r_upper < pd_r) And (0 < pd_r_upper)) Then
                    If pb_ItrFlag = True Then
                        pd_r = pd_r_upper
                        Return True
                    Else
                        pb_ItrFlag = True
                        pd_r = pd_r_upper + (xPercent(pd_r_upper, pd_tolerance) * pd_tempdecp) * -1
                    End If
                End If

                pi_decp = Power10(pd_delta_r)
                If pi_tempSign <> Sgn(pd_decp) And pb_ItrFlag = True Then
                    pb_ItrFlag = False
                End If
                ' Step refinement works as in the tip scan: the bracket is re-scanned with a
                ' smaller step until Power10 of the step no longer exceeds that of the tolerance.
                If pi_tempdecp < pi_decp And pi_tempSign <> Sgn(pd_decp) Then
                    pd_delta_r = pd_tempdecp * Math.Abs(xPercent(pd_delta_r_end - pd_delta_r_start, 1))
                    pd_r = pd_delta_r_start
                    pd_decp = pd_f_r_start

                End If
            Loop Until pi_tempSign <> Sgn(pd_decp)
            pd_r = InverseInterpolation(pd_delta_r_start, pd_f_r_start, pd_delta_r_end, pd_f_r_end, pd_f_r_dash)
            pd_decp = 1

            Do While Math.Abs(pd_decp) > pd_tolerance
                pd_Radius = pd_df / 2 + pd_r
                pd_delta = pd_db / (2 * pd_Radius)
                pd_f_r = pd_db / 2 * (ArcCos(pd_delta) - pd_evolvente_eb) + pd_r
                pd_decp = pd_Radius ^ 2 - (pd_db / 2) ^ 2 - pd_f_r ^ 2
                ' This is the exact dg/dr for R = df/2 + r. With dR/dr = +1, it is 2R −
                ' 2f_r·(rb²/(sqrt(1−δ²)·R²) + 1).
                pd_f_r_dash = 2 * pd_Radius - 2 * pd_f_r * (((pd_db / 2) ^ 2 / (Math.Sqrt(1 - pd_delta ^ 2) * pd_Radius ^ 2)) + 1)
                pd_r = pd_r - pd_decp / pd_f_r_dash
            Loop

        End If
        Return True
    End Function
    ''' <summary>
    ''' Gives the largest tip chamfer depth as |da/2 · sin(sb/db − β)|. β comes from
    ''' AngleCircleEvolvente at the tip, or is 0 when the tip is not outside the base circle.
    ''' </summary>
    Private Function Cal_dafd_Limit(ByRef pd_dafdMax As Double, ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_da As Double) As Boolean
        Dim pd_evolvente_sb As Double
        Dim pd_beta_f As Double

        pd_evolvente_sb = pd_sb / pd_db
        If pd_da > pd_db Then
            pd_beta_f = AngleCircleEvolvente(pd_db, pd_da)
        Else
            pd_beta_f = 0
        End If
        pd_dafdMax = pd_da / 2 * Math.Sin(pd_evolvente_sb - pd_beta_f)
        pd_dafdMax = Math.Abs(pd_dafdMax)

        Return True
    End Function
    Private Function Cal_dffd_Limit(ByRef pd_dffdMax As Double, ByRef pd_db As Double, ByRef pd_eb As Double, ByRef pd_df As Double) As Boolean
        Dim pd_evolvente_eb As Double
        Dim pd_beta_f As Double

        ' The angle is negated here, so the difference taken below works out to β + eb/db.
        pd_evolvente_eb = -pd_eb / pd_db
        If pd_df > pd_db Then
            pd_beta_f = AngleCircleEvolvente(pd_db, pd_df)
        Else
            pd_beta_f = 0
        End If

        ' Example: df=80 ≤ db=90 makes β = 0, so with eb/db = 0.1 the maximum is 40·sin(0.1) ≈
        ' 3.993.
        pd_dffdMax = pd_df / 2 * Math.Sin(pd_beta_f - pd_evolvente_eb)
        pd_dffdMax = Math.Abs(pd_dffdMax)

        Return True
    End Function
    ''' <summary>
    ''' For a given tip chamfer depth pd_dafd, this finds the chamfer's end point (pd_xm, pd_ym) on
    ''' the tip circle. It returns the angle range between the direction of the sb/db line and the
    ''' directions from that point to the flank points at the root and at the tip.
    ''' </summary>
    Private Function Cal_dafa_Limits(ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_dafd As Double, ByRef pd_dafaMin As Double, ByRef pd_dafaMax As Double) As Boolean
        Dim pd_beta_f As Double, pd_evolvente_sb As Double
        Dim pdXC1 As Double, pdYC1 As Double, pdXC2 As Double, pdYC2 As Double
        Dim pd_delta_alpha As Double, pd_delta_e As Double, pd_delta_m As Double, pd_alpha_plus_f As Double, pd_beta_plus_alpha As Double
        Dim pd_r_e As Double, pd_tanTempbeta_f As Double, pd_xm As Double, pd_ym As Double, pd_alpha_f As Double

        pd_evolvente_sb = pd_sb / pd_db
        If pd_da > pd_db Then
            pd_alpha_f = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)
            pd_beta_f = AngleCircleEvolvente(pd_db, pd_da)
        Else
            pd_beta_f = 0
        End If
        ' The angle between the tip radius and the chamfer depth leg is π/2 − (sb/db − β).
        pd_delta_alpha = md_pi - md_pi / 2 - (pd_evolvente_sb - pd_beta_f)
        ' This is the law of cosines with sides da/2 and pd_dafd enclosing pd_delta_alpha. The
        ' factor da·dafd is 2·(da/2)·dafd.
        pd_delta_m = Math.Sqrt((pd_da / 2) ^ 2 + pd_dafd ^ 2 - pd_da * pd_dafd * Math.Cos(pd_delta_alpha))
        ' The law of sines gives the angle at the gear centre. Added to β at the next step, it is
        ' the polar angle of the depth point.
        pd_delta_e = ArcSin(pd_dafd / pd_delta_m * Math.Sin(pd_delta_alpha))
        pd_alpha_plus_f = pd_beta_f + pd_delta_e
        ' This is the y-intercept b = y − tan(sb/db)·x of the line with slope tan(sb/db) through
        ' the depth point at polar (pd_delta_m, pd_alpha_plus_f).
        pd_beta_plus_alpha = pd_delta_m * (Math.Sin(pd_alpha_plus_f) - Math.Tan(pd_evolvente_sb) * Math.Cos(pd_alpha_plus_f))
        pd_tanTempbeta_f = (2 * pd_beta_plus_alpha * Math.Tan(pd_evolvente_sb)) / (1 + Math.Pow(Math.Tan(pd_evolvente_sb), 2))
        ' Substituting y = t·x + b into x² + y² = (da/2)² and dividing by 1 + t² gives x² + p·x +
        ' q = 0. p is pd_tanTempbeta_f and q is pd_r_e.
        pd_r_e = (pd_beta_plus_alpha ^ 2 - (pd_da / 2) ^ 2) / (1 + Math.Pow(Math.Tan(pd_evolvente_sb), 2))
        ' The larger root is taken first. The other root is used only when that one is negative.
        pd_xm = -pd_tanTempbeta_f / 2 + Math.Sqrt(Math.Pow(pd_tanTempbeta_f / 2, 2) - pd_r_e)
        If pd_xm < 0 Then pd_xm = -pd_tanTempbeta_f / 2 - Math.Sqrt(Math.Pow(pd_tanTempbeta_f / 2, 2) - pd_r_e)
        pd_ym = Math.Tan(pd_evolvente_sb) * pd_xm + pd_beta_plus_alpha

        ''Calculation of dafa_max and maxError_dafa_max --> three calculations
        pd_alpha_f = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)
        ' pdXC1/pdYC1 is the X_/Y_Coordinate_Evolvente point at the tip roll parameter.
        ' pdXC2/pdYC2 below uses the root roll parameter, or 0 when df ≤ db.
        pdXC1 = X_Coordinate_Evolvente(pd_db, pd_alpha_f)
        pdYC1 = Y_Coordinate_Evolvente(pd_db, pd_alpha_f)
        If pd_df > pd_db Then
            pd_alpha_f = Math.Sqrt((pd_df / pd_db) ^ 2 - 1)
        Else
            pd_alpha_f = 0
        End If
        pdXC2 = X_Coordinate_Evolvente(pd_db, pd_alpha_f)
        pdYC2 = Y_Coordinate_Evolvente(pd_db, pd_alpha_f)
        Dim pp1 As New Point3d
        Dim pp2 As New Point3d
        pp1.x = pd_xm : pp1.y = pd_ym : pp1.z = 0
        pp2.x = pdXC1 : pp2.y = pdYC1 : pp2.z = 0
        Dim v1 As New Vector3d(pp1, pp2) 'direct to R1 (C2->C1)
        pp1.x = pd_xm : pp1.y = pd_ym : pp1.z = 0
        pp2.x = pdXC2 : pp2.y = pdYC2 : pp2.z = 0
        Dim v2 As New Vector3d(pp1, pp2) 'direct to C3 (C2->C3)
        pd_evolvente_sb = pd_sb / pd_db
        pp1.x = pd_xm : pp1.y = pd_ym : pp1.z = 0
        ' This second point lies one unit back in x on the line of slope tan(sb/db) through
        ' (pd_xm, pd_ym). vMin therefore points along that line toward smaller x.
        pp2.x = pd_xm - 1.0#
        pp2.y = Math.Tan(pd_evolvente_sb) * (pd_xm - 1.0#) + pd_ym - Math.Tan(pd_evolvente_sb) * pd_xm
        pp2.z = 0
        Dim vMin As New Vector3d(pp1, pp2) 'direct to C4 (C2->C4)

        ' The minimum is the angle between the root-flank direction and the line. The maximum adds
        ' the angle between the tip-flank and root-flank directions.
        pd_dafaMin = ArcCos(ScalarProduct(v2, vMin))
        pd_dafaMax = pd_dafaMin + ArcCos(ScalarProduct(v1, v2))

        Return True
    End Function
    ''' <summary>
    ''' This is the root counterpart of Cal_dafa_Limits. It first places the chamfer point (pd_xm,
    ''' pd_ym) on the root circle. It then searches the roll angle α between the root and the tip at
    ''' which the involute's tangent passes through that point, and builds the angle range from that
    ''' flank point.
    ''' </summary>
    Private Function Cal_dffa_Limits(ByRef pd_db As Double, ByRef pd_eb As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_dffd As Double, ByRef pd_dffaMin As Double, ByRef pd_dffaMax As Double) As Boolean
        Dim pd_beta_f As Double, pd_evolvente_eb As Double
        Dim pdXC1 As Double, pdYC1 As Double, pdXC2 As Double, pdYC2 As Double
        Dim pd_delta_alpha As Double, pd_delta_e As Double, pd_delta_m As Double, pd_alpha_plus_f As Double, pd_beta_plus_alpha As Double
        Dim pd_r_e As Double, pd_tanTempbeta_f As Double, pd_xm As Double, pd_ym As Double, pd_alpha_f_da As Double
        Dim pd_alpha_f_a As Double, pd_f_a As Double, pd_f_a_dash As Double, delta_nr As Double
        Dim pd_alpha_start As Double, pd_f_start As Double, pd_alpha_end As Double, pd_f_end As Double, pd_f_a_dash_start As Double
        Dim pi_tempSign As Integer, pi_tempP10 As Integer
        Dim pd_delta_alpha_min As Double

        ''Tolerance calculation for Newton-Raphson-Method in alpha limit analyse
        pd_delta_alpha_min = NRTolCorrection((pd_db / 2) ^ 2)

        ' With the angle negated, the intercept and quadratic below mirror the tip version for the
        ' root circle and eb.
        pd_evolvente_eb = -pd_eb / pd_db

        If pd_df > pd_db Then
            pd_alpha_f_a = Math.Sqrt((pd_df / pd_db) ^ 2 - 1)
            pd_beta_f = AngleCircleEvolvente(pd_db, pd_df)
        Else
            pd_alpha_f_a = 0
            pd_beta_f = 0

        End If
        pd_delta_alpha = md_pi - md_pi / 2 - (pd_beta_f - pd_evolvente_eb)
        pd_delta_m = Math.Sqrt((pd_df / 2) ^ 2 + pd_dffd ^ 2 - pd_df * pd_dffd * Math.Cos(pd_delta_alpha))
        pd_delta_e = ArcSin(pd_dffd / pd_delta_m * Math.Sin(pd_delta_alpha))
        ' The depth angle is subtracted from β here, where the tip version adds it, because the
        ' root geometry is mirrored.
        pd_alpha_plus_f = pd_beta_f - pd_delta_e
        pd_beta_plus_alpha = pd_delta_m * (Math.Sin(pd_alpha_plus_f) - Math.Tan(pd_evolvente_eb) * Math.Cos(pd_alpha_plus_f))
        pd_tanTempbeta_f = (2 * pd_beta_plus_alpha * Math.Tan(pd_evolvente_eb)) / (1 + Math.Pow(Math.Tan(pd_evolvente_eb), 2))
        pd_r_e = (pd_beta_plus_alpha ^ 2 - (pd_df / 2) ^ 2) / (1 + Math.Pow(Math.Tan(pd_evolvente_eb), 2))
        pd_xm = -pd_tanTempbeta_f / 2 + Math.Sqrt(Math.Pow(pd_tanTempbeta_f / 2, 2) - pd_r_e)
        If pd_xm < 0 Then pd_xm = -pd_tanTempbeta_f / 2 - Math.Sqrt(Math.Pow(pd_tanTempbeta_f / 2, 2) - pd_r_e)
        pd_ym = Math.Tan(pd_evolvente_eb) * pd_xm + pd_beta_plus_alpha

        Dim pi_tolerance As Integer
        pi_tolerance = Power10(pd_delta_alpha_min)
        Dim ContinueFlag_md_a As Boolean
        ContinueFlag_md_a = False
        ' The roll parameter at the tip caps the scan. The scan starts from the root roll value,
        ' or 0, in steps of 1 degree.
        pd_alpha_f_da = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)
        delta_nr = DegToRad(1)
        pd_f_a_dash_start = 0

        ' With X = rb(cosα + α·sinα) and Y = rb(sinα − α·cosα), f_a = tanα·(X − xm) − (Y − ym). It
        ' is zero when (xm, ym) lies on the line through (X, Y) with slope tanα, which is the
        ' involute's tangent direction.
        pd_f_a = Math.Tan(pd_alpha_f_a) * (pd_db / 2 * (Math.Cos(pd_alpha_f_a) + pd_alpha_f_a * Math.Sin(pd_alpha_f_a)) - pd_xm) - (pd_db / 2 * (Math.Sin(pd_alpha_f_a) - pd_alpha_f_a * Math.Cos(pd_alpha_f_a)) - pd_ym)
        pi_tempSign = Sgn(pd_f_a)
        Do
            pd_alpha_start = pd_alpha_f_a
            pd_f_start = pd_f_a
            pd_alpha_f_a = pd_alpha_f_a + delta_nr
            ' The first time α passes the tip value, it is clamped there and the scan goes on. If
            ' there is still no sign change on the next pass, the scan exits with α at the tip and
            ' the flag set.
            If pd_alpha_f_a > pd_alpha_f_da Then
                If ContinueFlag_md_a = True Then
                    pd_alpha_f_a = pd_alpha_f_da
                    Exit Do
                Else
                    ContinueFlag_md_a = True
                    pd_alpha_f_a = pd_alpha_f_da
                End If
            End If
            pd_f_a = Math.Tan(pd_alpha_f_a) * (pd_db / 2 * (Math.Cos(pd_alpha_f_a) + pd_alpha_f_a * Math.Sin(pd_alpha_f_a)) - pd_xm) - (pd_db / 2 * (Math.Sin(pd_alpha_f_a) - pd_alpha_f_a * Math.Cos(pd_alpha_f_a)) - pd_ym)
            pd_alpha_end = pd_alpha_f_a
            pd_f_end = pd_f_a
            pi_tempP10 = Power10(delta_nr)
            If pi_tempSign <> Sgn(pd_f_a) And ContinueFlag_md_a = True Then
                ContinueFlag_md_a = False
            End If
            If pi_tolerance < pi_tempP10 And pi_tempSign <> Sgn(pd_f_a) Then
                delta_nr = Math.Abs(xPercent(pd_alpha_end - pd_alpha_start, 1))
                pd_alpha_f_a = pd_alpha_start
                pd_f_a = pd_f_start
            End If
        Loop Until pi_tempSign <> Sgn(pd_f_a)
        ' Newton-Raphson is skipped when the scan ended at the tip limit, so α stays at the tip
        ' value.
        If ContinueFlag_md_a <> True Then

            pd_alpha_f_a = InverseInterpolation(pd_alpha_start, pd_f_start, pd_alpha_end, pd_f_end, pd_f_a_dash_start)
            pd_f_a = 1
            Do While Math.Abs(pd_f_a) > pd_delta_alpha_min
                pd_f_a = Math.Tan(pd_alpha_f_a) * (pd_db / 2 * (Math.Cos(pd_alpha_f_a) + pd_alpha_f_a * Math.Sin(pd_alpha_f_a)) - pd_xm) - (pd_db / 2 * (Math.Sin(pd_alpha_f_a) - pd_alpha_f_a * Math.Cos(pd_alpha_f_a)) - pd_ym)
                ' d/dα of f_a is sec²α·(X − xm) + tanα·rb·α·cosα − rb·α·sinα. This uses dX/dα =
                ' rb·α·cosα and dY/dα = rb·α·sinα.
                pd_f_a_dash = 1 / Math.Pow(Math.Cos(pd_alpha_f_a), 2) * (pd_db / 2 * (Math.Cos(pd_alpha_f_a) + pd_alpha_f_a * Math.Sin(pd_alpha_f_a)) - pd_xm) + Math.Tan(pd_alpha_f_a) * (pd_db / 2 * (pd_alpha_f_a * Math.Cos(pd_alpha_f_a))) - pd_db / 2 * (pd_alpha_f_a * Math.Sin(pd_alpha_f_a))
                pd_alpha_f_a = pd_alpha_f_a - pd_f_a / pd_f_a_dash
            Loop
        End If
        ' The Newton result is capped at the tip roll parameter, so the flank point never lies
        ' beyond the tip.
        If pd_alpha_f_da < pd_alpha_f_a Then
            pd_alpha_f_a = pd_alpha_f_da
        End If
        ''Calculation of dffa_max and maxError_dffa_max
        pdXC1 = X_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
        pdYC1 = Y_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
        ' When the root is not outside the base circle, the root reference point is (df/2, 0) on
        ' the x-axis rather than an involute point.
        If pd_db < pd_df Then
            pd_alpha_f_a = Math.Sqrt((pd_df / pd_db) ^ 2 - 1)
            pdXC2 = X_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
            pdYC2 = Y_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
        Else
            pdXC2 = pd_df / 2
            pdYC2 = 0
        End If
        Dim pp1 As New Point3d
        Dim pp2 As New Point3d
        pp1.x = pd_xm : pp1.y = pd_ym : pp1.z = 0
        pp2.x = pdXC1 : pp2.y = pdYC1 : pp2.z = 0
        Dim v1 As New Vector3d(pp1, pp2) 'direct to R1 (C2->C1)
        pp1.x = pd_xm : pp1.y = pd_ym : pp1.z = 0
        pp2.x = pdXC2 : pp2.y = pdYC2 : pp2.z = 0
        Dim v2 As New Vector3d(pp1, pp2) 'direct to C3 (C2->C3)
        pd_evolvente_eb = -pd_eb / pd_db
        pp1.x = pd_xm : pp1.y = pd_ym : pp1.z = 0
        ' The direction runs one unit forward in x along the line of slope tan(−eb/db), which is
        ' opposite to the tip version.
        pp2.x = pd_xm + 1.0#
        pp2.y = Math.Tan(pd_evolvente_eb) * (pd_xm + 1.0#) + pd_ym - Math.Tan(pd_evolvente_eb) * pd_xm
        pp2.z = 0
        Dim vMin As New Vector3d(pp1, pp2) 'direct to C4 (C2->C4)
        ' Here both angles are measured from v1, the direction to the flank point found by the
        ' search.
        pd_dffaMin = ArcCos(ScalarProduct(v1, vMin))
        pd_dffaMax = pd_dffaMin + ArcCos(ScalarProduct(v1, v2))
        Return True
    End Function
#End Region

#Region "Calculation of points in involute portion"
    ''' <summary>
    ''' Places a tip rounding of radius pd_dar. It gives the centre (xmk, ymk), the contact point
    ''' (xak, yak) on the tip circle, and the flank point (xek, yek). A radius ≤ 0, or one that
    ''' would put the centre inside the base circle, leaves all outputs unchanged.
    ''' </summary>
    Private Function Cal_dar(ByRef pd_dar As Double, ByRef pd_dfr As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_xmk As Double, ByRef pd_ymk As Double, ByRef pd_xek As Double, ByRef pd_yek As Double, ByRef pd_xak As Double, ByRef pd_yak As Double) As Boolean
        If pd_dar <= 0 Then
            Return True
        Else

            If pd_da / 2 - pd_dar >= pd_db / 2 Then
                Dim alpha As Double
                ' α is chosen so that rb·α − dar = sqrt((da/2 − dar)² − rb²). Example: da=100,
                ' db=90, dar=2 gives α = (sqrt(279) + 2)/45 ≈ 0.4156.
                alpha = (Math.Sqrt((pd_da / 2 - pd_dar) ^ 2 - (pd_db / 2) ^ 2) + pd_dar) * 2 / pd_db

                ' The centre is the involute point at α moved dar along (−sinα, cosα). Its
                ' distance from the gear centre is sqrt(rb² + (rb·α − dar)²) = da/2 − dar, so the
                ' circle touches the tip circle from inside.
                pd_xmk = pd_db / 2 * Math.Cos(alpha) + (pd_db / 2 * alpha - pd_dar) * Math.Sin(alpha)
                pd_ymk = pd_db / 2 * Math.Sin(alpha) - (pd_db / 2 * alpha - pd_dar) * Math.Cos(alpha)
                ' The tip contact point lies on the tip circle along the ray from the gear centre
                ' through the rounding centre.
                pd_xak = pd_da / 2 * Math.Cos(Math.Atan(pd_ymk / pd_xmk))
                pd_yak = pd_da / 2 * Math.Sin(Math.Atan(pd_ymk / pd_xmk))
                pd_xek = X_Coordinate_Evolvente(pd_db, alpha)
                pd_yek = Y_Coordinate_Evolvente(pd_db, alpha)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Places a root rounding of radius pd_dfr. The centre sits at distance df/2 + dfr from the
    ''' gear centre, so the circle touches the root circle from outside. Only a radius of exactly 0
    ''' returns early.
    ''' </summary>
    Private Function Cal_dfr(ByRef pd_dar As Double, ByRef pd_dfr As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_db As Double, ByRef pd_eb As Double, ByRef pd_xmf As Double, ByRef pd_ymf As Double, ByRef pd_xef As Double, ByRef pd_yef As Double, ByRef pd_xaf As Double, ByRef pd_yaf As Double) As Boolean
        Dim alpha As Double
        If pd_dfr = 0 Then
            Return True
        Else
            ' This test is the same as requiring α ≥ 0 below, that is (df/2 + dfr)² − rb² ≥ dfr².
            If pd_db <= Math.Sqrt((pd_df + 2 * pd_dfr) ^ 2 - (2 * pd_dfr) ^ 2) Then
                alpha = (Math.Sqrt((pd_df / 2 + pd_dfr) ^ 2 - (pd_db / 2) ^ 2) - pd_dfr) * 2 / pd_db
                ' The centre is the involute point at α moved dfr along (sinα, −cosα). Its
                ' distance from the gear centre is sqrt(rb² + (rb·α + dfr)²) = df/2 + dfr.
                pd_xmf = pd_db / 2 * Math.Cos(alpha) + (pd_db / 2 * alpha + pd_dfr) * Math.Sin(alpha)
                pd_ymf = pd_db / 2 * Math.Sin(alpha) - (pd_db / 2 * alpha + pd_dfr) * Math.Cos(alpha)
                pd_xaf = pd_df / 2 * Math.Cos(Math.Atan(pd_ymf / pd_xmf))
                pd_yaf = pd_df / 2 * Math.Sin(Math.Atan(pd_ymf / pd_xmf))
                pd_xef = X_Coordinate_Evolvente(pd_db, alpha)
                pd_yef = Y_Coordinate_Evolvente(pd_db, alpha)
            Else
                ' Without a valid involute contact, the circle is instead placed tangent to the
                ' x-axis and to the root circle, and the flank point is set to (0, 0). Example:
                ' df=80, db=90, dfr=3 gives sqrt(1840)·2 ≈ 85.8 < 90, so the centre is ≈ (42.895,
                ' −3).
                pd_xmf = Math.Sqrt((pd_df / 2 + pd_dfr) ^ 2 - (pd_dfr) ^ 2)
                pd_ymf = -pd_dfr
                pd_xaf = pd_df / 2 * Math.Cos(Math.Atan(pd_ymf / pd_xmf))
                pd_yaf = pd_df / 2 * Math.Sin(Math.Atan(pd_ymf / pd_xmf))
                pd_xef = 0
                pd_yef = 0
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Places a tip chamfer from depth pd_dafd and angle pd_dafa. It gives the chamfer point (pd_c,
    ''' pd_d) on the tip circle and the point (pd_xaf, pd_yaf) where the chamfer line meets the
    ''' involute. pd_xff and pd_yff are never written.
    ''' </summary>
    Private Function Cal_daf(ByRef pd_dafd As Double, ByRef pd_dafa As Double, ByRef pd_xaf As Double, ByRef pd_yaf As Double, ByRef pd_xff As Double, ByRef pd_yff As Double, ByRef pd_c As Double, ByRef pd_d As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_db As Double, ByRef pd_sb As Double) As Boolean
        ''import
        ''db,da,pd_dafd,tan(pd_dafa):input in rad, s_b
        ''export xaf,pd_yaf,pd_c,pd_d
        Dim pd_delta_alpha As Double, pd_delta_e As Double, pd_delta_m As Double, pd_alpha_plus_f As Double, pd_beta_plus_alpha As Double
        Dim pd_r_e As Double, pd_alpha_plus_beta_minus_alpha_f As Double
        Dim pd_tanTempbeta_f As Double, pd_alpha_f_da As Double, pd_alpha_f_a As Double
        Dim pd_delta_alpha_end As Double, pd_f_alpha_end As Double
        Dim pd_f_a_interpol As Double = 0

        ''Tolerance calculation for Newton-Raphson-Method

        If pd_dafd = 0 Or pd_dafa = 0 Then
            ' A depth or angle of exactly 0 leaves every output unchanged.
            Return True
        End If
        Dim pd_tolerance As Double
        pd_tolerance = NRTolCorrection((pd_db / 2) ^ 2)

        Dim pd_sb_dbRado As Double, pd_Corr_beta_f As Double, pd_r_e_Limit As Double
        Dim pd_delta_alpha_start As Double, pd_f_alpha_start As Double
        Dim pi_tempSign As Integer, pi_tempP10 As Integer, pi_tempP10_a As Integer, pd_delta_alpha_abs As Double
        Dim pd_f_a_dash As Double, pd_f_a As Double
        Dim pdInternX As Double, pdInternY As Double
        Dim pb_ItrFlag As Boolean

        pd_sb_dbRado = pd_sb / pd_db
        If pd_da > pd_db Then
            pd_Corr_beta_f = AngleCircleEvolvente(pd_db, pd_da)
        Else
            pd_Corr_beta_f = 0
        End If
        ' This is the same bound as Cal_dafd_Limit but without Abs. A negative bound rejects every
        ' depth.
        pd_r_e_Limit = pd_da / 2 * Math.Sin(pd_sb_dbRado - pd_Corr_beta_f)

        ' Depths outside (0, limit) skip the whole computation, and all outputs keep their
        ' incoming values.
        If pd_dafd > 0 And pd_dafd < pd_r_e_Limit Then
            pd_delta_alpha = md_pi - md_pi / 2 - (pd_sb_dbRado - pd_Corr_beta_f)
            pd_delta_m = Math.Sqrt((pd_da / 2) ^ 2 + pd_dafd ^ 2 - pd_da * pd_dafd * Math.Cos(pd_delta_alpha))
            pd_delta_e = ArcSin(pd_dafd / pd_delta_m * Math.Sin(pd_delta_alpha))
            pd_alpha_plus_f = pd_Corr_beta_f + pd_delta_e
            pd_beta_plus_alpha = pd_delta_m * (Math.Sin(pd_alpha_plus_f) - Math.Tan(pd_sb_dbRado) * Math.Cos(pd_alpha_plus_f))
            pd_tanTempbeta_f = (2 * pd_beta_plus_alpha * Math.Tan(pd_sb_dbRado)) / (1 + Math.Pow((Math.Tan(pd_sb_dbRado)), 2))
            pd_r_e = (pd_beta_plus_alpha ^ 2 - (pd_da / 2) ^ 2) / (1 + Math.Pow((Math.Tan(pd_sb_dbRado)), 2))

            ''Analytical calculation of rf
            ''Tangent at point f(rf,df) (may be two tangents)
            ''Circle with center M(mx,myK) and base circle intersect at point F
            ''Line1(C1-C2)- Tangent at point f
            ''Line2(C3-C4) - Tangent at basic profil rack
            ''Find intersect point between both lines.
            ''y = tan(alpha_f)*x  (y=0 for x=0). Expression1
            ''(x-mx)^2 + (y-myK)^2 = rfe^2   Expression2 for circle with center M(mx,myK)
            ''Replacing y in Expression1 with Expression2.
            ''x^2 - 2 mx x + mx^2 + tan(alpha_f)* x^2 - 2*tan(alpha_f)* x + tan(alpha_f)^2 + myK^2 = rfe^2
            '' x^2 + 2*x*(-mx+-mx    +-   2*tan(alpha_f)*(+-myk)) + mx^2     tan(alpha_f)^2 + myK^2 - rfe^2
            ''   =  2*tan(alpha_f)*myK    mx/(1+tan(alpha_f)^2)
            pd_c = -pd_tanTempbeta_f / 2 + Math.Sqrt((pd_tanTempbeta_f / 2) ^ 2 - pd_r_e)
            If pd_c < 0 Then
                pd_c = -pd_tanTempbeta_f / 2 - Math.Sqrt((pd_tanTempbeta_f / 2) ^ 2 - pd_r_e)
            End If
            ' (pd_c, pd_d) is the crossing of the line with slope tan(sb/db) and the tip circle,
            ' found the same way as (xm, ym) in Cal_dafa_Limits.
            pd_d = Math.Tan(pd_sb_dbRado) * pd_c + pd_beta_plus_alpha


            ''Newton-Raphson analysis for alpha_f_a
            pd_alpha_plus_beta_minus_alpha_f = (Math.Sin(pd_sb_dbRado) + Math.Tan(pd_dafa) * Math.Cos(pd_sb_dbRado)) / (Math.Cos(pd_sb_dbRado) - Math.Tan(pd_dafa) * Math.Sin(pd_sb_dbRado))

            ' The slope factor computed above equals tan(sb/db + dafa) by the tangent addition
            ' formula, so the chamfer line is tilted by dafa from the sb/db direction.
            pi_tempP10_a = Power10(pd_tolerance)
            pb_ItrFlag = False
            Dim pd_f_a_dash_1 As Double
            Dim pd_f_a_dash_2 As Double
            pd_alpha_f_da = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)
            ' Unlike Cal_dffa_Limits, the scan starts at roll angle 0 and runs in 1-degree steps
            ' up to the tip roll value.
            pd_alpha_f_a = 0
            pd_delta_alpha_abs = DegToRad(1)

            ''First check for pd_alpha_f_a=0. Series to find optimal pd_delta_alpha
            pdInternX = pd_db / 2 * Math.Cos(pd_alpha_f_a) + pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
            pdInternY = pd_db / 2 * Math.Sin(pd_alpha_f_a) - pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
            ' f_a = m·(X − c) − (Y − d) is zero when the involute point lies on the chamfer line
            ' through (c, d) with slope m.
            pd_f_a = pdInternX * pd_alpha_plus_beta_minus_alpha_f - pdInternY - pd_c * pd_alpha_plus_beta_minus_alpha_f + pd_d
            pi_tempSign = Sgn(pd_f_a)
            Do
                pd_delta_alpha_start = pd_alpha_f_a
                pd_f_alpha_start = pd_f_a
                pd_alpha_f_a = pd_alpha_f_a + pd_delta_alpha_abs
                ' A first pass beyond the tip clamps α there. A second pass without a sign change
                ' ends the scan with α at the tip.
                If pd_alpha_f_a > pd_alpha_f_da Then
                    If pb_ItrFlag = True Then
                        pd_alpha_f_a = pd_alpha_f_da
                        Exit Do
                    Else
                        pb_ItrFlag = True
                        ''Creating the condition for optimizing pd_alpha_f_a limit at alpha_f_da
                        pd_alpha_f_a = pd_alpha_f_da
                    End If
                End If
                pdInternX = pd_db / 2 * Math.Cos(pd_alpha_f_a) + pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                pdInternY = pd_db / 2 * Math.Sin(pd_alpha_f_a) - pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                pd_f_a = pdInternX * pd_alpha_plus_beta_minus_alpha_f - pdInternY - pd_c * pd_alpha_plus_beta_minus_alpha_f + pd_d

                pd_delta_alpha_end = pd_alpha_f_a
                pd_f_alpha_end = pd_f_a
                pi_tempP10 = Power10(pd_delta_alpha_abs)
                If pi_tempSign <> Sgn(pd_f_a) And pb_ItrFlag = True Then
                    pb_ItrFlag = False
                End If
                If pi_tempP10_a < pi_tempP10 And pi_tempSign <> Sgn(pd_f_a) Then
                    pd_delta_alpha_abs = Math.Abs(xPercent(pd_delta_alpha_end - pd_delta_alpha_start, 1))
                    pd_alpha_f_a = pd_delta_alpha_start
                    pd_f_a = pd_f_alpha_start
                End If
            Loop Until pi_tempSign <> Sgn(pd_f_a)
            ' When the scan ended at the tip limit, α stays at the tip roll parameter and no
            ' Newton step runs.
            If pb_ItrFlag <> True Then
                pd_alpha_f_a = InverseInterpolation(pd_delta_alpha_start, pd_f_alpha_start, pd_delta_alpha_end, pd_f_alpha_end, pd_f_a_interpol)
                pd_f_a = 1
                Do While Math.Abs(pd_f_a) > pd_tolerance
                    pdInternX = pd_db / 2 * Math.Cos(pd_alpha_f_a) + pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                    pd_f_a_dash_1 = pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                    pdInternY = pd_db / 2 * Math.Sin(pd_alpha_f_a) - pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                    pd_f_a_dash_2 = pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                    pd_f_a = pdInternX * pd_alpha_plus_beta_minus_alpha_f - pdInternY - pd_c * pd_alpha_plus_beta_minus_alpha_f + pd_d
                    ' The derivative uses dX/dα = rb·α·cosα and dY/dα = rb·α·sinα, giving
                    ' m·rb·α·cosα − rb·α·sinα.
                    pd_f_a_dash = pd_f_a_dash_1 * pd_alpha_plus_beta_minus_alpha_f - pd_f_a_dash_2
                    pd_alpha_f_a = pd_alpha_f_a - pd_f_a / pd_f_a_dash
                Loop
            End If

            pd_xaf = X_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
            pd_yaf = Y_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
        End If ''end of if all conditions
        Return True
    End Function
    ''' <summary>
    ''' This is the root counterpart of Cal_daf. From depth pd_dffd and angle pd_dffa, it gives the
    ''' chamfer point (pd_c, pd_d) on the root circle and the far end (pd_xff, pd_yff) of the
    ''' chamfer line. pd_xaf and pd_yaf are never written.
    ''' </summary>
    Private Function Cal_dff(ByRef pd_dffd As Double, ByRef pd_dffa As Double, ByRef pd_xaf As Double, ByRef pd_yaf As Double, ByRef pd_xff As Double, ByRef pd_yff As Double, ByRef pd_c As Double, ByRef pd_d As Double, ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_db As Double, ByRef pd_eb As Double) As Boolean
        Dim pd_delta_alpha As Double, pd_delta_e As Double, pd_delta_m As Double, pd_alpha_plus_f As Double, pd_beta_plus_alpha As Double
        Dim pd_r_e As Double, pd_alpha_plus_beta_minus_alpha_f As Double
        Dim pd_tanTempbeta_f As Double, pd_alpha_f_da As Double, pd_alpha_f_a As Double
        Dim pd_delta_alpha_end As Double, pd_f_alpha_end As Double
        Dim pd_f_a_interpol As Double = 0

        ''Tolerance calculation for Newton-Raphson-Method
        If 0 = pd_dffd Or 0 = pd_dffa Then
            Return True
        End If
        Dim pd_tolerance As Double
        pd_tolerance = NRTolCorrection((pd_db / 2) ^ 2)

        Dim pd_eb_dbRado As Double, pd_Corr_beta_f As Double, pd_r_e_Limit As Double, pd_delta_alpha_start As Double
        Dim pd_f_alpha_start As Double, pi_tempSign As Integer, pi_tempP10 As Integer
        Dim pi_tempP10_a As Integer, pd_delta_alpha_abs As Double, pd_f_a_dash As Double
        Dim pd_f_a As Double, pb_ItrFlag As Boolean
        Dim pdInternX As Double, pdInternY As Double

        pd_eb_dbRado = -pd_eb / pd_db

        If pd_df > pd_db Then
            pd_Corr_beta_f = AngleCircleEvolvente(pd_db, pd_df)
        Else
            pd_Corr_beta_f = 0
        End If
        ' The bound matches Cal_dffd_Limit without Abs. Only depths strictly between 0 and it are
        ' processed.
        pd_r_e_Limit = pd_df / 2 * Math.Sin(pd_Corr_beta_f - pd_eb_dbRado)

        If pd_dffd > 0 And pd_dffd < pd_r_e_Limit Then
            pd_delta_alpha = md_pi - md_pi / 2 - (pd_Corr_beta_f - pd_eb_dbRado)
            pd_delta_m = Math.Sqrt((pd_df / 2) ^ 2 + pd_dffd ^ 2 - pd_df * pd_dffd * Math.Cos(pd_delta_alpha))
            pd_delta_e = ArcSin(pd_dffd / pd_delta_m * Math.Sin(pd_delta_alpha))
            ' The depth angle is subtracted from β, mirroring the tip formula for the root.
            pd_alpha_plus_f = pd_Corr_beta_f - pd_delta_e
            pd_beta_plus_alpha = pd_delta_m * (Math.Sin(pd_alpha_plus_f) - Math.Tan(pd_eb_dbRado) * Math.Cos(pd_alpha_plus_f))
            pd_tanTempbeta_f = (2 * pd_beta_plus_alpha * Math.Tan(pd_eb_dbRado)) / (1 + Math.Pow(Math.Tan(pd_eb_dbRado), 2))
            pd_r_e = (pd_beta_plus_alpha ^ 2 - (pd_df / 2) ^ 2) / (1 + Math.Pow(Math.Tan(pd_eb_dbRado), 2))
            ''Analytical calculation of rf
            ''Tangent at point f(rf,df) (may be two tangents)
            ''Circle with center M(mx,myK) and base circle intersect at point F
            ''Line1(C1-C2)- Tangent at point f
            ''Line2(C3-C4) - Tangent at basic profil rack
            ''Find intersect point between both lines.
            ''y = tan(alpha_f)*x  (y=0 for x=0). Expression1
            ''(x-mx)^2 + (y-myK)^2 = rfe^2   Expression2 for circle with center M(mx,myK)
            ''Replacing y in Expression1 with Expression2.
            ''x^2 - 2 mx x + mx^2 + tan(alpha_f)* x^2 - 2*tan(alpha_f)* x + tan(alpha_f)^2 + myK^2 = rfe^2
            ''  x^2 + 2*x*(-mx+-mx    +-   2*tan(alpha_f)*(+-myk)) + mx^2     tan(alpha_f)^2 + myK^2 - rfe^2
            ''    =   2*tan(alpha_f)*myK    mx/(1+tan(alpha_f)^2)
            pd_c = -pd_tanTempbeta_f / 2 + Math.Sqrt((pd_tanTempbeta_f / 2) ^ 2 - pd_r_e)
            If pd_c < 0 Then
                pd_c = -pd_tanTempbeta_f / 2 - Math.Sqrt((pd_tanTempbeta_f / 2) ^ 2 - pd_r_e)
            End If
            pd_d = Math.Tan(pd_eb_dbRado) * pd_c + pd_beta_plus_alpha

            'Newton-Raphson analysis for alfa_f_b------------------
            pd_alpha_plus_beta_minus_alpha_f = (Math.Sin(pd_eb_dbRado) + Math.Tan(pd_dffa) * Math.Cos(pd_eb_dbRado)) / (Math.Cos(pd_eb_dbRado) - Math.Tan(pd_dffa) * Math.Sin(pd_eb_dbRado))
            ' c − d/m is where the chamfer line meets the x-axis. When the root is inside the base
            ' circle and that crossing lies between df/2 and db/2, the end point is taken there
            ' and no involute search runs.
            If pd_df / 2 < -pd_d / pd_alpha_plus_beta_minus_alpha_f + pd_c And -pd_d / pd_alpha_plus_beta_minus_alpha_f + pd_c <= pd_db / 2 And pd_df < pd_db Then
                pd_xff = -pd_d / pd_alpha_plus_beta_minus_alpha_f + pd_c
                pd_yff = 0

            Else
                pi_tempP10_a = Power10(pd_tolerance)
                pb_ItrFlag = False
                Dim pd_f_a_dash_1 As Double
                Dim pd_f_a_dash_2 As Double
                pd_alpha_f_da = Math.Sqrt((pd_da / pd_db) ^ 2 - 1)
                ' Otherwise the involute is scanned from roll angle 0 up to the tip roll value,
                ' exactly as in Cal_daf.
                pd_alpha_f_a = 0
                pd_delta_alpha_abs = DegToRad(1)

                pdInternX = pd_db / 2 * Math.Cos(pd_alpha_f_a) + pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                pdInternY = pd_db / 2 * Math.Sin(pd_alpha_f_a) - pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                pd_f_a = pdInternX * pd_alpha_plus_beta_minus_alpha_f - pdInternY - pd_c * pd_alpha_plus_beta_minus_alpha_f + pd_d
                pi_tempSign = Sgn(pd_f_a)

                Do
                    pd_delta_alpha_start = pd_alpha_f_a
                    pd_f_alpha_start = pd_f_a
                    pd_alpha_f_a = pd_alpha_f_a + pd_delta_alpha_abs
                    If pd_alpha_f_a > pd_alpha_f_da Then
                        If pb_ItrFlag = True Then
                            pd_alpha_f_a = pd_alpha_f_da
                            Exit Do
                        Else
                            pb_ItrFlag = True
                            ''Creating the condition for optimizing pd_alpha_f_a limit at alpha_f_da
                            pd_alpha_f_a = pd_alpha_f_da
                        End If
                    End If
                    pdInternX = pd_db / 2 * Math.Cos(pd_alpha_f_a) + pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                    pdInternY = pd_db / 2 * Math.Sin(pd_alpha_f_a) - pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                    pd_f_a = pdInternX * pd_alpha_plus_beta_minus_alpha_f - pdInternY - pd_c * pd_alpha_plus_beta_minus_alpha_f + pd_d

                    pd_delta_alpha_end = pd_alpha_f_a
                    pd_f_alpha_end = pd_f_a
                    pi_tempP10 = Power10(pd_delta_alpha_abs)
                    If pi_tempSign <> Sgn(pd_f_a) And pb_ItrFlag = True Then
                        pb_ItrFlag = False
                    End If
                    If pi_tempP10_a < pi_tempP10 And pi_tempSign <> Sgn(pd_f_a) Then
                        pd_delta_alpha_abs = Math.Abs(xPercent(pd_delta_alpha_end - pd_delta_alpha_start, 1))
                        pd_alpha_f_a = pd_delta_alpha_start
                        pd_f_a = pd_f_alpha_start
                    End If
                Loop Until pi_tempSign <> Sgn(pd_f_a)
                ' Newton-Raphson runs only when the scan found a sign change before the tip limit.
                If pb_ItrFlag <> True Then
                    pd_alpha_f_a = InverseInterpolation(pd_delta_alpha_start, pd_f_alpha_start, pd_delta_alpha_end, pd_f_alpha_end, pd_f_a_interpol)
                    pd_f_a = 1
                    Do While Math.Abs(pd_f_a) > pd_tolerance
                        pdInternX = pd_db / 2 * Math.Cos(pd_alpha_f_a) + pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                        pd_f_a_dash_1 = pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                        pdInternY = pd_db / 2 * Math.Sin(pd_alpha_f_a) - pd_db / 2 * pd_alpha_f_a * Math.Cos(pd_alpha_f_a)
                        pd_f_a_dash_2 = pd_db / 2 * pd_alpha_f_a * Math.Sin(pd_alpha_f_a)
                        pd_f_a = pdInternX * pd_alpha_plus_beta_minus_alpha_f - pdInternY - pd_c * pd_alpha_plus_beta_minus_alpha_f + pd_d
                        pd_f_a_dash = pd_f_a_dash_1 * pd_alpha_plus_beta_minus_alpha_f - pd_f_a_dash_2
                        pd_alpha_f_a = pd_alpha_f_a - pd_f_a / pd_f_a_dash
                    Loop
                End If

                ' pd_xff and pd_yff are the X_/Y_Coordinate_Evolvente point at the final α, which
                ' is the tip roll value when no crossing was found.
                pd_xff = X_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
                pd_yff = Y_Coordinate_Evolvente(pd_db, pd_alpha_f_a)
            End If
        End If
        Return True
    End Function
#End Region

End Class
