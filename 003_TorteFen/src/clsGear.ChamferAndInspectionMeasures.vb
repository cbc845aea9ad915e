' Computes a gear's tip and root edge settings (the tokens (dar), (dafd), (dafa), (dfr), (dffd),
' (dffa)), its span width over a number of teeth, and its measurement over or between pins or
' balls. All inputs, limits and results live in shared clsGear fields. Each of the three
' calculations follows the same chain: its Cal method clears the error text and its success flag,
' resets dependent values, requires mb_GS, mb_GSV and mb_GSD, computes limits, validates the
' inputs against them and then computes results. ms_GPBC records which edge settings are active
' and in what order they were entered, and it steers which limits are recomputed and which
' geometry routine runs. For internal gears (mi_GT ≠ 0), tip and root diameters are swapped before
' the edge routines run, and the reported names are swapped to match.
Option Strict Off
Option Explicit On

Imports System.Math
Imports StdStr
Imports StdMsg
Imports GearCal
Imports GearCalAPI
Imports Err2019
Imports UtiLib
Imports PepsApiCSharp

Partial Friend Class clsGear

    ''' <summary>
    ''' Records edge setting s_P in ms_GPBC, newest first. A zero value removes the token. If the
    ''' token is already at index 0, nothing changes. Otherwise tokens that cannot coexist with it
    ''' are removed and it is inserted at the front. Example: "(dafd)" followed by setting dafa
    ''' gives "(dafa)(dafd)"; then setting dar removes both, leaving "(dar)"; then setting dfr gives
    ''' "(dfr)(dar)".
    ''' </summary>
    Private Sub GearBCPSet(ByVal s_P As String, ByVal d_V As Double)
        If d_V = 0 Then
            ms_GPBC = StdStrReplace(ms_GPBC, s_P, "")
        Else
            If ms_GPBC.Length > 0 And StdStrPFind(ms_GPBC, s_P) = 0 Then

            Else
                ' (dar) excludes both (dafd) and (dafa), while (dafd) and (dafa) exclude only
                ' (dar) and themselves, so the pair can coexist. The root-side tokens below follow
                ' the same rule.
                If s_P = "(dar)" Then
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dar)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dafd)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dafa)", "")

                ElseIf s_P = "(dafd)" Then
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dar)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dafd)", "")

                ElseIf s_P = "(dafa)" Then
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dar)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dafa)", "")

                ElseIf s_P = "(dfr)" Then
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dfr)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dffd)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dffa)", "")

                ElseIf s_P = "(dffd)" Then
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dfr)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dffd)", "")

                ElseIf s_P = "(dffa)" Then
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dfr)", "")
                    ms_GPBC = StdStrReplace(ms_GPBC, "(dffa)", "")
                End If

                ' s_P itself was removed above, so this insert never produces a duplicate token.
                ms_GPBC = ms_GPBC.Insert(0, s_P)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False with mb_GSBC still False if any prerequisite flag or the range check fails.
    ''' GearBCReset(2) also clears span-width and pin results, so a maintainer must rerun those
    ''' calculations afterwards.
    ''' </summary>
    Private Function GearBCCal() As Boolean
        ms_ErrVar = ""
        ms_ErrDes = ""
        mb_GSBC = False
        GearBCReset(2)
        If Not mb_GS Then 'basic gear settings
            GearBCCal = False
        Else
            If Not mb_GSV Then 'Vee-block settings
                GearBCCal = False
            Else
                If Not mb_GSD Then 'Diameter-C settings, (da, df)
                    GearBCCal = False
                Else
                    ' Limits must be computed first, because GearBCCheckPara compares against
                    ' md_Ldar*, md_Ldaf*, md_Ldfr* and md_Ldff*.
                    GearBCCalLimits()
                    If Not GearBCCheckPara() Then
                        GearBCCal = False
                        Exit Function
                    End If
                    GearBCCalPara()

                    GearBCCal = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Computes the maximum, and for angles the minimum, of every edge setting. The side whose
    ''' family token StdStrPFindRev reports at index l_Count - 1 is computed against the unmodified
    ''' opposite diameter. Its resulting diameter (md_Tda or md_Tdf) then tightens the opposite
    ''' side's limit.
    ''' </summary>
    Private Function GearBCCalLimits() As Boolean

        Dim ld_da As Double, ld_df As Double
        ' For internal gears the tip and root diameters are swapped, so the edge routines always
        ' receive the tip-side diameter as ld_da.
        If mi_GT = 0 Then
            ld_da = md_da
            ld_df = md_df
        Else
            ld_da = md_df
            ld_df = md_da
        End If

        BlendChamferBaseLimits(md_LdarMax, md_LdfrMax, md_LdafdMax, md_LdffdMax, md_LdafaMin, md_LdafaMax, md_LdffaMin, md_LdffaMax, md_dafd, md_dffd, md_db, md_sb, md_eb, ld_da, ld_df)
        ' The unmodified diameters are kept so that the driving side's limit can be taken against
        ' the full opposite diameter.
        md_LTda = ld_da
        md_LTdf = ld_df

        ' The coordinates are cleared so that stale points from an earlier run cannot feed md_Tda
        ' or md_Tdf.
        md_xam = 0
        md_yam = 0
        md_xae = 0
        md_yae = 0
        md_xak = 0
        md_yak = 0
        md_xfm = 0
        md_yfm = 0
        md_xfe = 0
        md_yfe = 0
        md_xfk = 0
        md_yfk = 0

        Dim l_Count As Integer
        l_Count = StdStrPCount(ms_GPBC)

        If l_Count > 0 And StdStrPFindRev(ms_GPBC, "(da") = l_Count - 1 Then
            If StdStrPFind(ms_GPBC, "(dar") > -1 Then

                ' A value equal to md_LdarMax is still used here, even though GearBCCheckPara
                ' later rejects it with its strict upper bound.
                If 0 < md_dar And md_dar <= md_LdarMax Then
                    Cal_dar_limit(md_db, md_sb, ld_da, md_LTdf, md_LdarMax)
                    Cal_dar(md_dar, md_dfr, ld_da, ld_df, md_db, md_sb, md_xam, md_yam, md_xae, md_yae, md_xak, md_yak)
                    ' Twice the distance of the end point (md_xae, md_yae) from the origin gives a
                    ' diameter. It stays 0 when the value is out of range, and the root-side limit
                    ' below is then skipped.
                    md_Tda = 2 * Pythagoras(md_xae, md_yae)
                End If

            ElseIf StdStrPFind(ms_GPBC, "(daf") > -1 Then

                If 0 < md_dafd And md_dafd < md_LdafdMax And md_LdafaMin < md_dafa And md_dafa <= md_LdafaMax Then

                    Cal_dafa_Limits(md_db, md_sb, ld_da, md_LTdf, md_dafd, md_LdafaMin, md_LdafaMax)
                    Cal_daf(md_dafd, md_dafa, md_xae, md_yae, md_xam, md_yam, md_xak, md_yak, ld_da, ld_df, md_db, md_sb)
                    md_Tda = 2 * Pythagoras(md_xae, md_yae)

                End If
            End If


            ' The root-side limit is recomputed against the tip diameter already reduced by the
            ' tip edge, md_Tda, rather than md_LTda.
            If StdStrPFind(ms_GPBC, "(dfr") > -1 Then

                If md_Tda > 0 Then
                    Cal_dfr_limit(md_db, md_eb, md_Tda, ld_df, md_LdfrMax)
                End If

            ElseIf StdStrPFind(ms_GPBC, "(dff") > -1 Then

                If md_Tda > 0 And 0 < md_dffd And md_dffd < md_LdffdMax Then
                    Cal_dffa_Limits(md_db, md_eb, md_Tda, ld_df, md_dffd, md_LdffaMin, md_LdffaMax)
                End If

            End If
        End If

        ' This is the mirror case, with the root side driving. Its limit uses md_LTda, and the
        ' tip-side limit is then recomputed against md_Tdf.
        If l_Count > 0 And StdStrPFindRev(ms_GPBC, "(df") = l_Count - 1 Then

            If StdStrPFind(ms_GPBC, "(dfr") > -1 Then

                If 0 < md_dfr And md_dfr <= md_LdfrMax Then
                    Cal_dfr_limit(md_db, md_eb, md_LTda, ld_df, md_LdfrMax)
                    Cal_dfr(md_dar, md_dfr, ld_da, ld_df, md_db, md_eb, md_xfm, md_yfm, md_xfe, md_yfe, md_xfk, md_yfk)
                    md_Tdf = 2 * Pythagoras(md_xfe, md_yfe)
                End If

            ElseIf StdStrPFind(ms_GPBC, "(dff") > -1 Then

                If 0 < md_dffd And md_dffd < md_LdffdMax And md_LdffaMin < md_dffa And md_dffa <= md_LdffaMax Then

                    Cal_dffa_Limits(md_db, md_eb, md_LTda, ld_df, md_dffd, md_LdffaMin, md_LdffaMax)
                    Cal_dff(md_dffd, md_dffa, md_xfm, md_yfm, md_xfe, md_yfe, md_xfk, md_yfk, ld_da, ld_df, md_db, md_eb)
                    md_Tdf = 2 * Pythagoras(md_xfe, md_yfe)

                End If
            End If


            If StdStrPFind(ms_GPBC, "(dar") > -1 Then

                If md_Tdf > 0 Then
                    Cal_dar_limit(md_db, md_sb, ld_da, md_Tdf, md_LdarMax)
                End If

            ElseIf StdStrPFind(ms_GPBC, "(daf") > -1 Then

                If md_Tdf > 0 Then
                    Cal_dafa_Limits(md_db, md_sb, ld_da, md_Tdf, md_dafd, md_LdafaMin, md_LdafaMax)
                End If

            End If


        End If

        GearBCCalLimits = True

    End Function

    ''' <summary>
    ''' Checks each active setting in a fixed order (dar, dfr, dafd, dafa, dffd, dffa) and reports
    ''' only the first failure. All bounds are strict. For internal gears the reported name is the
    ''' swapped counterpart, matching the diameter swap.
    ''' </summary>
    Private Function GearBCCheckPara() As Boolean

        If StdStrPFind(ms_GPBC, "(dar") > -1 AndAlso Not (0 < md_dar And md_dar < md_LdarMax) Then
            If mi_GT = 0 Then
                ms_ErrVar = "dar"
            Else
                ms_ErrVar = "dfr"
            End If
            ms_ErrDes = DblToStdStr(0) + " < " + ms_ErrVar + " < " + DblToStdStr(md_LdarMax)
            GearBCCheckPara = False
            Exit Function

        ElseIf StdStrPFind(ms_GPBC, "(dfr") > -1 AndAlso Not (0 < md_dfr And md_dfr < md_LdfrMax) Then

            If mi_GT = 0 Then
                ms_ErrVar = "dfr"
            Else
                ms_ErrVar = "dar"
            End If

            ms_ErrDes = DblToStdStr(0) + " < " + ms_ErrVar + " < " + DblToStdStr(md_LdfrMax)
            GearBCCheckPara = False
            Exit Function

        ElseIf StdStrPFind(ms_GPBC, "(dafd") > -1 AndAlso Not (0 < md_dafd And md_dafd < md_LdafdMax) Then

            If mi_GT = 0 Then
                ms_ErrVar = "dafd"
            Else
                ms_ErrVar = "dffd"
            End If
            ms_ErrDes = DblToStdStr(0) + " < " + ms_ErrVar + " < " + DblToStdStr(md_LdafdMax)
            GearBCCheckPara = False
            Exit Function

        ElseIf StdStrPFind(ms_GPBC, "(dafa") > -1 AndAlso Not (md_LdafaMin < md_dafa And md_dafa < md_LdafaMax) Then
            If mi_GT = 0 Then
                ms_ErrVar = "dafa"
            Else
                ms_ErrVar = "dffa"
            End If
            ' Angle values and limits are held in radians and converted to degrees only for the
            ' message text.
            ms_ErrDes = DblToStdStr(RadToDeg(md_LdafaMin)) + " < " + ms_ErrVar + " < " + DblToStdStr(RadToDeg(md_LdafaMax))
            GearBCCheckPara = False
            Exit Function

        ElseIf StdStrPFind(ms_GPBC, "(dffd") > -1 AndAlso Not (0 < md_dffd And md_dffd < md_LdffdMax) Then
            If mi_GT = 0 Then
                ms_ErrVar = "dffd"
            Else
                ms_ErrVar = "dafd"
            End If
            ms_ErrDes = DblToStdStr(0) + " < " + ms_ErrVar + " < " + DblToStdStr(md_LdffdMax)
            GearBCCheckPara = False
            Exit Function

        ElseIf StdStrPFind(ms_GPBC, "(dffa") > -1 AndAlso Not (md_LdffaMin < md_dffa And md_dffa < md_LdffaMax) Then
            If mi_GT = 0 Then
                ms_ErrVar = "dffa"
            Else
                ms_ErrVar = "dafa"
            End If
            ms_ErrDes = DblToStdStr(RadToDeg(md_LdffaMin)) + " < " + ms_ErrVar + " < " + DblToStdStr(RadToDeg(md_LdffaMax))
            GearBCCheckPara = False
            Exit Function

        End If
        ' mb_GSBC becomes True only when every active setting passed its check.
        mb_GSBC = True
        GearBCCheckPara = True
    End Function

    ''' <summary>
    ''' Recomputes the edge geometry coordinates from validated inputs. At most one tip routine (dar
    ''' or daf) and one root routine (dfr or dff) run. Cal_dar and Cal_dfr each receive the opposite
    ''' round value as well.
    ''' </summary>
    Private Function GearBCCalPara() As Boolean
        'dar, dfr, dafd, dafa, dffd, dffa
        Dim ld_da As Double, ld_df As Double
        If mi_GT = 0 Then
            ld_da = md_da
            ld_df = md_df
        Else
            ld_da = md_df
            ld_df = md_da
        End If

        md_xam = 0
        md_yam = 0
        md_xae = 0
        md_yae = 0
        md_xak = 0
        md_yak = 0
        md_xfm = 0
        md_yfm = 0
        md_xfe = 0
        md_yfe = 0
        md_xfk = 0
        md_yfk = 0

        If StdStrPFind(ms_GPBC, "(dar") > -1 Then
            Cal_dar(md_dar, md_dfr, ld_da, ld_df, md_db, md_sb, md_xam, md_yam, md_xae, md_yae, md_xak, md_yak)

        ElseIf StdStrPFind(ms_GPBC, "(daf") > -1 Then
            Cal_daf(md_dafd, md_dafa, md_xae, md_yae, md_xam, md_yam, md_xak, md_yak, ld_da, ld_df, md_db, md_sb)
        End If

        If StdStrPFind(ms_GPBC, "(dfr") > -1 Then
            Cal_dfr(md_dar, md_dfr, ld_da, ld_df, md_db, md_eb, md_xfm, md_yfm, md_xfe, md_yfe, md_xfk, md_yfk)

        ElseIf StdStrPFind(ms_GPBC, "(dff") > -1 Then
            Cal_dff(md_dffd, md_dffa, md_xfm, md_yfm, md_xfe, md_yfe, md_xfk, md_yfk, ld_da, ld_df, md_db, md_eb)
        End If

        GearBCCalPara = True
    End Function

    ''' <summary>
    ''' Flag 0 and flag 1 behave identically here: they clear ms_GPBC, the error entries and every
    ''' input. Flag 2 keeps inputs whose token is still in ms_GPBC. Limits, coordinates and mb_GSBC
    ''' are cleared for every flag.
    ''' </summary>
    Sub GearBCReset(ByVal i_Flag As Integer)
        'i_Flag: 0-Reset All including Flag mb_GSBC, 1-Reset All beside Flag mb_GSBC, 2-Reset Limits
        mb_GSBC = False
        md_LdarMax = 0
        md_LdfrMax = 0
        md_LTda = 0
        md_LTdf = 0
        md_Tda = 0
        md_Tdf = 0
        md_LdafdMax = 0
        md_LdffdMax = 0
        md_LdafaMax = 0
        md_LdffaMax = 0
        md_LdafaMin = 0
        md_LdffaMin = 0
        md_xfk = 0
        md_yfk = 0
        md_xak = 0
        md_yak = 0
        md_xfm = 0
        md_yfm = 0
        md_xam = 0
        md_yam = 0
        md_xfe = 0
        md_yfe = 0
        md_xae = 0
        md_yae = 0

        If i_Flag = 0 Or i_Flag = 1 Then
            ms_GPBC = ""
            GearErrReset("dar;dafd;dafa;dfr;dffd;dffa")
            md_dar = 0
            md_dafd = 0
            md_dafa = 0
            md_dafaDeg = 0
            md_dfr = 0
            md_dffd = 0
            md_dffa = 0
            md_dffaDeg = 0
        Else

            ' The full tokens with closing parentheses are searched for, so dafd and dafa are kept
            ' or cleared independently.
            If StdStrPFind(ms_GPBC, "(dar)") = -1 Then
                md_dar = 0
            End If
            If StdStrPFind(ms_GPBC, "(dafd)") = -1 Then
                md_dafd = 0
            End If
            If StdStrPFind(ms_GPBC, "(dafa)") = -1 Then
                md_dafa = 0
                md_dafaDeg = 0
            End If

            If StdStrPFind(ms_GPBC, "(dfr)") = -1 Then
                md_dfr = 0
            End If
            If StdStrPFind(ms_GPBC, "(dffd)") = -1 Then
                md_dffd = 0
            End If
            If StdStrPFind(ms_GPBC, "(dffa)") = -1 Then
                md_dffa = 0
                md_dffaDeg = 0
            End If

        End If

        ' Flag 1 is passed on as 2, so span-width and pin inputs (md_tzw, md_trd) survive and only
        ' their results are cleared. Flag 0 clears those inputs too.
        If (i_Flag = 1) Then
            i_Flag = 2
        End If

        GearTWReset(i_Flag)
        GearTRReset(i_Flag)

    End Sub


    ''' <summary>
    ''' Evaluates the expression db·tan(be + ad) − db·ad for external gears, or db·ad − db·tan(ad −
    ''' al) for internal gears. The roll value ad = √((d/db)² − 1) is taken at the tip for the
    ''' maximum and at the root for the minimum.
    ''' </summary>
    Private Function Cal_trd_Limits(ByRef pd_LtrdMax As Double, ByRef pd_LtrdMin As Double, ByRef pi_GT As Integer, ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_eb As Double, ByRef pd_da As Double, ByRef pd_df As Double) As Boolean
        'External: In and Out tooth Involute crosing on da
        'Internal: Out and In tooth Involute crosing on da
        Dim ld_ad_Max As Double
        Dim ld_ad_Min As Double
        Dim ld_b_Max As Double
        Dim ld_b_Min As Double

        Dim ld_al As Double
        Dim ld_be As Double


        If pi_GT = 0 Then 'External gear

            ' ld_b_Max first holds the angular bound π/2 − be and is reused below for the maximum
            ' itself.
            ld_ad_Max = Sqrt((pd_da / pd_db) ^ 2 - 1)


            ld_b_Max = md_pi / 2 - pd_eb / pd_db
            ' Past this bound, be + ad would pass π/2, where Tan changes sign. ad is therefore
            ' replaced by xPercent of the bound.
            If ld_b_Max < ld_ad_Max Then
                ld_ad_Max = xPercent(ld_b_Max, 90)
            End If

            ld_be = pd_eb / pd_db
            ld_b_Max = pd_db * Tan(ld_be + ld_ad_Max) - pd_db * ld_ad_Max

            ' A root inside the base circle would make the Sqrt argument negative, so the roll
            ' value is set to 0 instead.
            If pd_df < pd_db Then
                ld_ad_Min = 0
            Else
                ld_ad_Min = Sqrt((pd_df / pd_db) ^ 2 - 1)
            End If

            If ld_be > 0 Then
                ld_b_Min = pd_db * Tan(ld_be + ld_ad_Min) - pd_db * ld_ad_Min
            Else
                ld_b_Min = 0
            End If

        Else 'Internal gear


            ' If the tip lies inside the base circle, the roll value falls back to eb/db. It is
            ' then raised to at least be, keeping ad − al consistent with the external case.
            If pd_da < pd_db Then
                ld_ad_Max = pd_eb / pd_db
            Else
                ld_ad_Max = Sqrt((pd_da / pd_db) ^ 2 - 1)
            End If

            ld_be = pd_eb / pd_db
            If ld_ad_Max < ld_be Then
                ld_ad_Max = ld_be
            End If

            ld_al = pd_sb / pd_db
            ld_b_Max = pd_db * ld_ad_Max - pd_db * Tan(ld_ad_Max - ld_al)


            ld_ad_Min = Sqrt((pd_df / pd_db) ^ 2 - 1)

            ld_b_Min = pd_db * ld_ad_Min - pd_db * Tan(ld_ad_Min - ld_al)

        End If

        pd_LtrdMin = ld_b_Min
        pd_LtrdMax = ld_b_Max

        Cal_trd_Limits = True
    End Function

    ''' <summary>
    ''' Uses the well-known span formula m·cos α·((zw − 0.5)π + 2x·tan α + z·inv α), where inv α =
    ''' tan α − α. Example: m = 2, z = 20, α = 20°, x = 0, zw = 3 gives 2·0.93969·(7.85398 +
    ''' 0.29809) ≈ 15.321.
    ''' </summary>
    Private Function Cal_W(ByRef pd_w As Double, ByRef pd_zw As Double, ByRef pd_m As Double, ByRef pd_z As Double, ByRef pd_a As Double, ByRef pd_x As Double) As Boolean
        'Tangent length or span width measurement
        pd_w = pd_m * Cos(pd_a) * ((pd_zw - 1) * md_pi + md_pi / 2 + 2 * pd_x * Tan(pd_a) + pd_z * (Tan(pd_a) - pd_a))
        Cal_W = True
    End Function

    ''' <summary>
    ''' Starts the pin-centre radius ld_bei from a rough estimate and lets Cal_rm refine it in
    ''' place. The result md_trdm is the chord 2·ld_bei·sin(δ/2) between two pin centres over the
    ''' angle from Cal_delta; for δ = π this is 2·ld_bei. Pin diameter is added for external gears
    ''' and subtracted for internal gears.
    ''' </summary>
    Private Function Cal_DM_MA_DD(ByRef pd_rdm As Double, ByRef pd_rma As Double, ByRef pd_rdd As Double, ByRef pd_rd As Double, ByRef pd_LrmMin As Double, ByRef pi_GT As Integer, ByRef pd_z As Double, ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_eb As Double, ByRef pd_df As Double) As Boolean
        'Measurement over/between pins/balls

        Dim ld_del As Double
        Dim ld_be As Double
        Dim ld_bei As Double
        Dim ld_rm As Double

        Cal_delta(ld_del, pd_z)

        If pi_GT = 0 Then
            ld_be = pd_eb / pd_db
            ld_rm = md_pi
            ld_bei = Pythagoras(pd_db / 2, pd_db / 2 * ld_rm + pd_rd / 2)
            Cal_rm(ld_bei, pd_db, pd_rd, ld_be, ld_bei, -1, pi_GT, pd_LrmMin)

            pd_rdm = 2 * Sin(ld_del / 2) * ld_bei
            pd_rma = pd_rdm + pd_rd
            ' This is the gap between the pin edge and the root circle, clamped so that only
            ' negative values, where the pin reaches below the root circle, are kept.
            pd_rdd = (ld_bei - pd_rd / 2 - pd_df / 2)
            If 0 < pd_rdd Then
                pd_rdd = 0
            End If
        Else
            ld_be = pd_sb / pd_db
            ld_rm = md_pi
            ld_bei = Pythagoras(pd_db / 2, pd_db / 2 * ld_rm - pd_rd / 2)

            Cal_rm(ld_bei, pd_db, pd_rd, ld_be, ld_bei, -1, pi_GT, pd_LrmMin)
            pd_rdm = 2 * Sin(ld_del / 2) * ld_bei
            pd_rma = pd_rdm - pd_rd
            pd_rdd = 0
        End If

        Cal_DM_MA_DD = True
    End Function


    ''' <summary>
    ''' Uses the standard formula for the number of spanned teeth. r flips the sign of the profile
    ''' shift for internal gears, and Abs keeps the Sqrt argument non-negative. Example: z = 20, α =
    ''' 20°, x = 0 gives 20/π·0.34907 + 0.5 ≈ 2.722.
    ''' </summary>
    Private Function Cal_zw_Std(ByRef pd_zw As Double, ByRef pi_GT As Integer, ByRef pd_a As Double, ByRef pd_z As Double, ByRef pd_x As Double) As Boolean
        'Least tooth numbers for tangent length

        Dim x As Double, ld_b As Double, r As Double
        If pi_GT = 0 Then
            r = 1
        Else
            r = -1
        End If

        ld_b = pd_z * Cos(pd_a) / (pd_z + 2 * (pd_x * r))
        x = Abs(1 - ld_b ^ 2)
        pd_zw = pd_z / md_pi * (Sqrt(x) / ld_b - (2 * (pd_x * r) / pd_z) * Tan(pd_a) - Tan(pd_a) + pd_a) + 0.5

        ' A fractional part below 0.5 is truncated. Otherwise the value goes to NIN, as 2.722
        ' does.
        If pd_zw - Int(pd_zw) < 0.5 Then
            pd_zw = Int(pd_zw)
        Else
            pd_zw = NIN(pd_zw)
        End If


        Cal_zw_Std = True
    End Function

    ''' <summary>
    ''' Computes the pin size whose contact lies on reference diameter pd_d, using the same
    ''' expressions as Cal_trd_Limits. It returns 0 when pd_d lies outside the range between the tip
    ''' and root diameters, whose order is reversed for internal gears.
    ''' </summary>
    Private Function Cal_rd_Std(ByRef pd_rd As Double, ByRef pi_GT As Integer, ByRef pd_d As Double, ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_eb As Double, ByRef pd_da As Double, ByRef pd_df As Double) As Boolean

        Dim ld_ad As Double, ld_b As Double

        If pi_GT = 0 Then

            If pd_da < pd_d Then
                pd_rd = 0
                Cal_rd_Std = True
                Exit Function
            End If

            If pd_d < pd_df Then
                pd_rd = 0
                Cal_rd_Std = True
                Exit Function
            End If

            ld_ad = Sqrt((pd_d / pd_db) ^ 2 - 1)
            ld_b = pd_eb / pd_db
            pd_rd = pd_db * Tan(ld_b + ld_ad) - pd_db * ld_ad
        Else

            If pd_d < pd_da Then
                pd_rd = 0
                Cal_rd_Std = True
                Exit Function
            End If

            If pd_df < pd_d Then
                pd_rd = 0
                Cal_rd_Std = True
                Exit Function
            End If


            ld_ad = Sqrt((pd_d / pd_db) ^ 2 - 1)
            ld_b = pd_sb / pd_db

            pd_rd = pd_db * ld_ad - pd_db * Tan(ld_ad - ld_b)
        End If


        Cal_rd_Std = True
    End Function


    ''' <summary>
    ''' Flag 1 replaces md_tzw with the standard tooth count before checking. A zero md_tzw returns
    ''' False without setting any error text.
    ''' </summary>
    Private Function GearTWCal(ByVal i_TW_Flag As Integer) As Boolean

        ms_ErrVar = ""
        ms_ErrDes = ""
        mb_GSTW = False
        GearTWReset(2) 'Reset limits and values
        If Not mb_GS Then ' Basic gear settings
            GearTWCal = False
        Else
            If Not mb_GSV Then 'Vee-block settings
                GearTWCal = False
            Else
                If Not mb_GSD Then 'Check diamete-C settings, da, df
                    GearTWCal = False
                Else
                    If i_TW_Flag = 1 Then
                        GearTWCalParaStd()
                    End If

                    If md_tzw = 0 Then
                        GearTWCal = False
                        Exit Function
                    End If

                    If Not GearTWCheckPara() Then
                        GearTWCal = False
                        Exit Function
                    End If

                    If Not GearTWCalPara() Then
                        GearTWCal = False
                        Exit Function
                    End If
                    mb_GSTW = True
                    GearTWCal = True
                End If
            End If
        End If
    End Function

    Private Function GearTWCheckPara() As Boolean
        If Not (md_LzwMin <= md_tzw And md_tzw <= md_LzwMax) Then
            ms_ErrVar = "tzw"
            ms_ErrDes = DblToStdStr(md_LzwMin) + " <= " + "zw" + " <= " + DblToStdStr(md_LzwMax)
            GearTWCheckPara = False
        Else
            GearTWCheckPara = True
        End If
    End Function

    ''' <summary>
    ''' An out-of-range standard count falls back to md_LzwMax, whatever that field currently holds.
    ''' GearTWReset never clears it.
    ''' </summary>
    Private Function GearTWCalParaStd() As Boolean
        Cal_zw_Std(md_tzw, mi_GT, md_a, md_z, md_x)
        If Not (md_LzwMin <= md_tzw And md_tzw <= md_LzwMax) Then
            md_tzw = md_LzwMax
        End If
        GearTWCalParaStd = True
    End Function

    Private Function GearTWCalPara() As Boolean
        Cal_W(md_tw, md_tzw, md_m, md_z, md_a, md_x)
        GearTWCalPara = True
    End Function

    ''' <summary>
    ''' mb_GSTW is cleared for every flag. Only flags 0 and 1 also clear the tooth count input.
    ''' </summary>
    Sub GearTWReset(ByVal i_Flag As Integer)
        'i_Flag: 0-Reset All including Flag mb_GSTW. 1-Reset All beside Flag mb_GSTW, 2-reset Limit
        mb_GSTW = False
        If i_Flag = 0 Or i_Flag = 1 Then
            md_tzw = 0
            md_tw = 0
        Else
            md_tw = 0
        End If
    End Sub

    ''' <summary>
    ''' Limits are computed before GearTRCalParaStd runs, because its fallback reads md_LtrdMax. As
    ''' in GearTWCal, a zero md_trd returns False without error text.
    ''' </summary>
    Private Function GearTRCal(ByVal i_TR_Flag As Integer) As Boolean

        ms_ErrVar = ""
        ms_ErrDes = ""
        mb_GSTR = False
        GearTRReset(2) 'Reset limits and values
        If Not mb_GS Then ' Basic gear settings
            GearTRCal = False
        Else
            If Not mb_GSV Then 'Vee-block settings
                GearTRCal = False
            Else
                If Not mb_GSD Then 'Check diamete-C settings, da, df
                    GearTRCal = False
                Else
                    GearTRCalLimits()
                    If i_TR_Flag = 1 Then
                        GearTRCalParaStd()
                    End If

                    If md_trd = 0 Then
                        GearTRCal = False
                        Exit Function
                    End If

                    If Not GearTRCheckPara() Then
                        GearTRCal = False
                        Exit Function
                    End If

                    If Not GearTRCalPara() Then
                        GearTRCal = False
                        Exit Function
                    End If
                    mb_GSTR = True
                    GearTRCal = True
                End If
            End If
        End If
    End Function

    Private Function GearTRCalLimits() As Boolean
        Cal_trd_Limits(md_LtrdMax, md_LtrdMin, mi_GT, md_db, md_sb, md_eb, md_da, md_df)
        GearTRCalLimits = True
    End Function

    Private Function GearTRCheckPara() As Boolean
        ' Both bounds are strict. The message labels the value "DM", while ms_ErrVar is "trd".
        If Not (md_LtrdMin < md_trd And md_trd < md_LtrdMax) Then
            ms_ErrVar = "trd"
            ms_ErrDes = DblToStdStr(md_LtrdMin) + " < " + "DM" + " < " + DblToStdStr(md_LtrdMax)
            GearTRCheckPara = False
        Else
            GearTRCheckPara = True
        End If
    End Function

    Private Function GearTRCalParaStd() As Boolean
        Cal_rd_Std(md_trd, mi_GT, md_d, md_db, md_sb, md_eb, md_da, md_df)
        ' An out-of-range standard pin size is replaced by a value that xPercent derives from
        ' md_LtrdMax and md_NRTol.
        If Not (md_LtrdMin < md_trd And md_trd < md_LtrdMax) Then
            md_trd = xPercent(100 - md_NRTol, md_LtrdMax)
        End If
        GearTRCalParaStd = True
    End Function

    Private Function GearTRCalPara() As Boolean
        Cal_DM_MA_DD(md_trdm, md_trma, md_trdd, md_trd, md_LrmMin, mi_GT, md_z, md_db, md_sb, md_eb, md_df)
        GearTRCalPara = True
    End Function

    ''' <summary>
    ''' The limits and mb_GSTR are cleared for every flag. The pin size input md_trd survives only
    ''' with flag 2.
    ''' </summary>
    Sub GearTRReset(ByVal i_Flag As Integer)
        'i_Flag: 0-Reset All including Flag mb_GSTR. 1-Reset All beside Flag mb_GSTR, 2-reset Limit
        mb_GSTR = False
        md_LtrdMax = 0
        md_LtrdMin = 0
        If i_Flag = 0 Or i_Flag = 1 Then
            md_trd = 0
            md_trdm = 0
            md_trma = 0
            md_trdd = 0
        Else
            md_trdm = 0
            md_trma = 0
            md_trdd = 0
        End If
    End Sub

End Class
